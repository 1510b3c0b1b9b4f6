<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDnD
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDnD))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabDD = New OBVOTIX.OBVOTIXTab()
        Me.tabIndividual = New C1.Win.C1Command.C1DockingTabPage()
        Me.lblNote1 = New System.Windows.Forms.Label()
        Me.btnSendInboxIndividual = New System.Windows.Forms.Button()
        Me.grd = New OBVOTIX.OBVOTIXGrid()
        Me.tabMultiDoc = New C1.Win.C1Command.C1DockingTabPage()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.lblNote2 = New System.Windows.Forms.Label()
        Me.grdMultiDoc = New OBVOTIX.OBVOTIXTreeGrid()
        Me.btnSendToInboxMultiple = New System.Windows.Forms.Button()
        Me.mnuPopUp.SuspendLayout()
        CType(Me.tabDD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDD.SuspendLayout()
        Me.tabIndividual.SuspendLayout()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMultiDoc.SuspendLayout()
        CType(Me.grdMultiDoc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(6, 330)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(491, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'mnuPopUp
        '
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpDelete})
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(108, 26)
        '
        'mnuPopUpDelete
        '
        Me.mnuPopUpDelete.Name = "mnuPopUpDelete"
        Me.mnuPopUpDelete.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpDelete.Text = "Delete"
        '
        'tabDD
        '
        Me.tabDD.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabDD.Controls.Add(Me.tabIndividual)
        Me.tabDD.Controls.Add(Me.tabMultiDoc)
        Me.tabDD.Location = New System.Drawing.Point(5, 5)
        Me.tabDD.Name = "tabDD"
        Me.tabDD.RememberLastTab = True
        Me.tabDD.SelectedIndex = 1
        Me.tabDD.Size = New System.Drawing.Size(493, 319)
        Me.tabDD.TabIndex = 0
        Me.tabDD.TabSizeMode = C1.Win.C1Command.TabSizeModeEnum.Fixed
        Me.tabDD.TabsSpacing = 5
        Me.tabDD.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        '
        'tabIndividual
        '
        Me.tabIndividual.Controls.Add(Me.lblNote1)
        Me.tabIndividual.Controls.Add(Me.btnSendInboxIndividual)
        Me.tabIndividual.Controls.Add(Me.grd)
        Me.tabIndividual.Location = New System.Drawing.Point(1, 1)
        Me.tabIndividual.Name = "tabIndividual"
        Me.tabIndividual.Size = New System.Drawing.Size(491, 294)
        Me.tabIndividual.TabForeColor = System.Drawing.SystemColors.ControlText
        Me.tabIndividual.TabIndex = 0
        Me.tabIndividual.TabStop = False
        Me.tabIndividual.Text = "Individual Filings per Case"
        '
        'lblNote1
        '
        Me.lblNote1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNote1.AutoSize = True
        Me.lblNote1.Location = New System.Drawing.Point(52, 235)
        Me.lblNote1.Name = "lblNote1"
        Me.lblNote1.Size = New System.Drawing.Size(331, 13)
        Me.lblNote1.TabIndex = 1
        Me.lblNote1.Text = "Note:  Filing code security will be applied when the document is sent."
        '
        'btnSendInboxIndividual
        '
        Me.btnSendInboxIndividual.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendInboxIndividual.Location = New System.Drawing.Point(10, 255)
        Me.btnSendInboxIndividual.Name = "btnSendInboxIndividual"
        Me.btnSendInboxIndividual.Size = New System.Drawing.Size(446, 25)
        Me.btnSendInboxIndividual.TabIndex = 2
        Me.btnSendInboxIndividual.Text = "&Send to Circuit Clerk's Inbox"
        Me.btnSendInboxIndividual.UseVisualStyleBackColor = True
        '
        'grd
        '
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.ContextMenuStrip = Me.mnuPopUp
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.Location = New System.Drawing.Point(10, 10)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 20
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grd.Size = New System.Drawing.Size(452, 220)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 0
        Me.grd.UseCompatibleTextRendering = True
        Me.grd.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'tabMultiDoc
        '
        Me.tabMultiDoc.Controls.Add(Me.btnDown)
        Me.tabMultiDoc.Controls.Add(Me.btnUp)
        Me.tabMultiDoc.Controls.Add(Me.lblNote2)
        Me.tabMultiDoc.Controls.Add(Me.grdMultiDoc)
        Me.tabMultiDoc.Controls.Add(Me.btnSendToInboxMultiple)
        Me.tabMultiDoc.Location = New System.Drawing.Point(1, 1)
        Me.tabMultiDoc.Name = "tabMultiDoc"
        Me.tabMultiDoc.Size = New System.Drawing.Size(491, 294)
        Me.tabMultiDoc.TabForeColor = System.Drawing.SystemColors.ControlText
        Me.tabMultiDoc.TabIndex = 1
        Me.tabMultiDoc.TabStop = False
        Me.tabMultiDoc.Text = "Multiple Documents per Filing"
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.Location = New System.Drawing.Point(451, 127)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(31, 49)
        Me.btnDown.TabIndex = 2
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.Location = New System.Drawing.Point(451, 67)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(31, 49)
        Me.btnUp.TabIndex = 1
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'lblNote2
        '
        Me.lblNote2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNote2.AutoSize = True
        Me.lblNote2.Location = New System.Drawing.Point(58, 238)
        Me.lblNote2.Name = "lblNote2"
        Me.lblNote2.Size = New System.Drawing.Size(331, 13)
        Me.lblNote2.TabIndex = 3
        Me.lblNote2.Text = "Note:  Filing code security will be applied when the document is sent."
        '
        'grdMultiDoc
        '
        Me.grdMultiDoc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMultiDoc.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grdMultiDoc.ColumnInfo = resources.GetString("grdMultiDoc.ColumnInfo")
        Me.grdMultiDoc.ContextMenuStrip = Me.mnuPopUp
        Me.grdMultiDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdMultiDoc.ForeColor = System.Drawing.Color.Black
        Me.grdMultiDoc.Location = New System.Drawing.Point(10, 10)
        Me.grdMultiDoc.Name = "grdMultiDoc"
        Me.grdMultiDoc.Rows.Count = 1
        Me.grdMultiDoc.Rows.DefaultSize = 19
        Me.grdMultiDoc.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grdMultiDoc.Size = New System.Drawing.Size(435, 220)
        Me.grdMultiDoc.StyleInfo = resources.GetString("grdMultiDoc.StyleInfo")
        Me.grdMultiDoc.TabIndex = 0
        Me.grdMultiDoc.Tree.Column = 0
        Me.grdMultiDoc.Tree.LineColor = System.Drawing.SystemColors.ButtonShadow
        Me.grdMultiDoc.Tree.Style = CType((((C1.Win.C1FlexGrid.TreeStyleFlags.Lines Or C1.Win.C1FlexGrid.TreeStyleFlags.Symbols) _
            Or C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar) _
            Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf), C1.Win.C1FlexGrid.TreeStyleFlags)
        Me.grdMultiDoc.UseCompatibleTextRendering = True
        Me.grdMultiDoc.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'btnSendToInboxMultiple
        '
        Me.btnSendToInboxMultiple.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendToInboxMultiple.Location = New System.Drawing.Point(10, 255)
        Me.btnSendToInboxMultiple.Name = "btnSendToInboxMultiple"
        Me.btnSendToInboxMultiple.Size = New System.Drawing.Size(436, 25)
        Me.btnSendToInboxMultiple.TabIndex = 4
        Me.btnSendToInboxMultiple.Text = "Send to &Circuit Clerk's  Inbox"
        Me.btnSendToInboxMultiple.UseVisualStyleBackColor = True
        '
        'frmDnD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 368)
        Me.Controls.Add(Me.tabDD)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(522, 406)
        Me.Name = "frmDnD"
        Me.Text = "Drag and Drop PDF Files"
        Me.mnuPopUp.ResumeLayout(False)
        CType(Me.tabDD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDD.ResumeLayout(False)
        Me.tabIndividual.ResumeLayout(False)
        Me.tabIndividual.PerformLayout()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMultiDoc.ResumeLayout(False)
        Me.tabMultiDoc.PerformLayout()
        CType(Me.grdMultiDoc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabDD As OBVOTIX.OBVOTIXTab
    Friend WithEvents tabIndividual As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents btnSendInboxIndividual As System.Windows.Forms.Button
    Friend WithEvents grd As OBVOTIX.OBVOTIXGrid
    Friend WithEvents tabMultiDoc As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents grdMultiDoc As OBVOTIX.OBVOTIXTreeGrid
    Friend WithEvents btnSendToInboxMultiple As System.Windows.Forms.Button
    Friend WithEvents lblNote1 As System.Windows.Forms.Label
    Friend WithEvents lblNote2 As System.Windows.Forms.Label
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
End Class
