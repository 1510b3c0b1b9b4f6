<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDocTabs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocTabs))
        Me.tabViewer = New OBVOTIXTab()
        CType(Me.tabViewer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabViewer
        '
        Me.tabViewer.Alignment = System.Windows.Forms.TabAlignment.Top
        Me.tabViewer.CanCloseTabs = True
        Me.tabViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabViewer.Location = New System.Drawing.Point(0, 0)
        Me.tabViewer.Name = "tabViewer"
        Me.tabViewer.Size = New System.Drawing.Size(676, 485)
        Me.tabViewer.TabIndex = 0
        Me.tabViewer.TabSizeMode = CType(3, C1.Win.C1Command.TabSizeModeEnum)
        Me.tabViewer.TabsSpacing = -1
        Me.tabViewer.VisualStyle = CType(12, C1.Win.C1Command.VisualStyle)
        Me.tabViewer.VisualStyleBase = CType(12, C1.Win.C1Command.VisualStyle)
        '
        'frmDocTabs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 485)
        Me.Controls.Add(Me.tabViewer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(692, 523)
        Me.Name = "frmDocTabs"
        Me.Text = "Documents - "
        CType(Me.tabViewer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabViewer As OBVOTIXTab
End Class
