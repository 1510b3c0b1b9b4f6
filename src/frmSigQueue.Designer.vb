<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSigQueue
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSigQueue))
        Me.grd = New OBVOTIX.OBVOTIXTreeGrid()
        Me.mnuPopUpGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpGridEditCase = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpGridDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpGridFileStamp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpGridSendInbox = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.tmr = New System.Windows.Forms.Timer(Me.components)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPopUpGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'grd
        '
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.ContextMenuStrip = Me.mnuPopUpGrid
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.Location = New System.Drawing.Point(12, 12)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grd.Size = New System.Drawing.Size(821, 413)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 0
        Me.grd.Tree.Column = 0
        Me.grd.Tree.LineColor = System.Drawing.SystemColors.ButtonShadow
        Me.grd.Tree.Style = CType((((C1.Win.C1FlexGrid.TreeStyleFlags.Lines Or C1.Win.C1FlexGrid.TreeStyleFlags.Symbols) _
                    Or C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar) _
                    Or C1.Win.C1FlexGrid.TreeStyleFlags.Leaf), C1.Win.C1FlexGrid.TreeStyleFlags)
        Me.grd.UseCompatibleTextRendering = True
        '
        'mnuPopUpGrid
        '
        Me.mnuPopUpGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpGridEditCase, Me.mnuPopUpGridDelete, Me.mnuPopUpGridFileStamp, Me.mnuPopUpGridSendInbox})
        Me.mnuPopUpGrid.Name = "mnuPopUpGrid"
        Me.mnuPopUpGrid.Size = New System.Drawing.Size(148, 92)
        Me.mnuPopUpGrid.Text = "Grid"
        '
        'mnuPopUpGridEditCase
        '
        Me.mnuPopUpGridEditCase.Name = "mnuPopUpGridEditCase"
        Me.mnuPopUpGridEditCase.Size = New System.Drawing.Size(147, 22)
        Me.mnuPopUpGridEditCase.Text = "Edit Case"
        '
        'mnuPopUpGridDelete
        '
        Me.mnuPopUpGridDelete.Name = "mnuPopUpGridDelete"
        Me.mnuPopUpGridDelete.Size = New System.Drawing.Size(147, 22)
        Me.mnuPopUpGridDelete.Text = "Delete"
        '
        'mnuPopUpGridFileStamp
        '
        Me.mnuPopUpGridFileStamp.Name = "mnuPopUpGridFileStamp"
        Me.mnuPopUpGridFileStamp.Size = New System.Drawing.Size(147, 22)
        Me.mnuPopUpGridFileStamp.Text = "File Stamp"
        '
        'mnuPopUpGridSendInbox
        '
        Me.mnuPopUpGridSendInbox.Name = "mnuPopUpGridSendInbox"
        Me.mnuPopUpGridSendInbox.Size = New System.Drawing.Size(147, 22)
        Me.mnuPopUpGridSendInbox.Text = "Send to Inbox"
        '
        'tmr
        '
        Me.tmr.Interval = 10000
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(12, 431)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(821, 27)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'frmSigQueue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(845, 472)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.grd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(861, 511)
        Me.Name = "frmSigQueue"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Signature Queue"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPopUpGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grd As OBVOTIXTreeGrid
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents tmr As System.Windows.Forms.Timer
    Friend WithEvents mnuPopUpGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpGridEditCase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpGridDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpGridFileStamp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpGridSendInbox As System.Windows.Forms.ToolStripMenuItem
End Class
