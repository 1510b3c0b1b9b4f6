<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFormIDs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFormIDs))
        Me.grd = New OBVOTIX.OBVOTIXTreeGrid
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.btnCancel = New System.Windows.Forms.Button
        Me.mnuFormIDs = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewCivil = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewCriminal = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPopUp.SuspendLayout()
        Me.mnuFormIDs.SuspendLayout()
        Me.SuspendLayout()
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
        Me.grd.Location = New System.Drawing.Point(10, 30)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grd.Size = New System.Drawing.Size(679, 554)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 0
        Me.grd.Tree.Column = 0
        Me.grd.Tree.LineColor = System.Drawing.SystemColors.ButtonShadow
        Me.grd.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        Me.grd.UseCompatibleTextRendering = True
        '
        'mnuPopUp
        '
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpAdd, Me.mnuPopUpEdit, Me.mnuPopUpDelete})
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(108, 70)
        Me.mnuPopUp.Text = "PopUp"
        '
        'mnuPopUpAdd
        '
        Me.mnuPopUpAdd.Name = "mnuPopUpAdd"
        Me.mnuPopUpAdd.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpAdd.Text = "Add"
        '
        'mnuPopUpEdit
        '
        Me.mnuPopUpEdit.Name = "mnuPopUpEdit"
        Me.mnuPopUpEdit.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpEdit.Text = "Edit"
        '
        'mnuPopUpDelete
        '
        Me.mnuPopUpDelete.Name = "mnuPopUpDelete"
        Me.mnuPopUpDelete.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpDelete.Text = "Delete"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(10, 598)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(679, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "E&xit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'mnuFormIDs
        '
        Me.mnuFormIDs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView})
        Me.mnuFormIDs.Location = New System.Drawing.Point(0, 0)
        Me.mnuFormIDs.Name = "mnuFormIDs"
        Me.mnuFormIDs.Size = New System.Drawing.Size(699, 24)
        Me.mnuFormIDs.TabIndex = 2
        Me.mnuFormIDs.Text = "View"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(93, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewAll, Me.mnuViewCivil, Me.mnuViewCriminal})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "&View"
        '
        'mnuViewAll
        '
        Me.mnuViewAll.Checked = True
        Me.mnuViewAll.CheckOnClick = True
        Me.mnuViewAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewAll.Name = "mnuViewAll"
        Me.mnuViewAll.Size = New System.Drawing.Size(183, 22)
        Me.mnuViewAll.Text = "&All Filing Types"
        '
        'mnuViewCivil
        '
        Me.mnuViewCivil.CheckOnClick = True
        Me.mnuViewCivil.Name = "mnuViewCivil"
        Me.mnuViewCivil.Size = New System.Drawing.Size(183, 22)
        Me.mnuViewCivil.Text = "Ci&vil Filing Types"
        '
        'mnuViewCriminal
        '
        Me.mnuViewCriminal.CheckOnClick = True
        Me.mnuViewCriminal.Name = "mnuViewCriminal"
        Me.mnuViewCriminal.Size = New System.Drawing.Size(183, 22)
        Me.mnuViewCriminal.Text = "Cri&minal Filing Types"
        '
        'frmFormIDs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(699, 635)
        Me.Controls.Add(Me.mnuFormIDs)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuFormIDs
        Me.MinimumSize = New System.Drawing.Size(715, 674)
        Me.Name = "frmFormIDs"
        Me.Text = "Form IDs"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPopUp.ResumeLayout(False)
        Me.mnuFormIDs.ResumeLayout(False)
        Me.mnuFormIDs.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grd As OBVOTIX.OBVOTIXTreeGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormIDs As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewCivil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewCriminal As System.Windows.Forms.ToolStripMenuItem
End Class
