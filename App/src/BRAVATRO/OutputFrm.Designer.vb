Namespace BRAVATRO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputFrm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents documentPanel1 As System.Windows.Forms.Panel
    Friend WithEvents textControl1 As TXTextControl.TextControl
    Friend WithEvents outlineTree1 As System.Windows.Forms.TreeView
    Friend WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents pageLabel1 As System.Windows.Forms.ToolStripStatusLabel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.documentPanel1 = New System.Windows.Forms.Panel
        Me.textControl1 = New TXTextControl.TextControl
        Me.outlineTree1 = New System.Windows.Forms.TreeView
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip
        Me.pageLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.documentPanel1.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'textControl1
        '
        Me.textControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.textControl1.Name = "textControl1"
        Me.textControl1.TabIndex = 0
        '
        'documentPanel1
        '
        Me.documentPanel1.Controls.Add(Me.textControl1)
        Me.documentPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.documentPanel1.Name = "documentPanel1"
        Me.documentPanel1.TabIndex = 0
        '
        'outlineTree1
        '
        Me.outlineTree1.Dock = System.Windows.Forms.DockStyle.Left
        Me.outlineTree1.HideSelection = False
        Me.outlineTree1.Name = "outlineTree1"
        Me.outlineTree1.Size = New System.Drawing.Size(200, 500)
        Me.outlineTree1.TabIndex = 1
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pageLabel1})
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.TabIndex = 2
        '
        'pageLabel1
        '
        Me.pageLabel1.Name = "pageLabel1"
        '
        'OutputFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 650)
        Me.Controls.Add(Me.documentPanel1)
        Me.Controls.Add(Me.outlineTree1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Name = "OutputFrm"
        Me.documentPanel1.ResumeLayout(False)
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
