<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ctrlFlds
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    Friend WithEvents miDefaultSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDefaultClear As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCustom = New System.Windows.Forms.Button()
        Me.mnuDefaults = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miDefaultSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.miDefaultClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepList = New System.Windows.Forms.ToolStripSeparator()
        Me.miSearchList = New System.Windows.Forms.ToolStripMenuItem()
        Me.miRefreshList = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        Me.mnuDefaults.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.btnCustom)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(700, 500)
        Me.Panel1.TabIndex = 0
        '
        'btnCustom
        '
        Me.btnCustom.Location = New System.Drawing.Point(0, 0)
        Me.btnCustom.Name = "btnCustom"
        Me.btnCustom.Size = New System.Drawing.Size(75, 23)
        Me.btnCustom.TabIndex = 0
        Me.btnCustom.Visible = False
        '
        'mnuDefaults
        '
        Me.mnuDefaults.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miDefaultSet, Me.miDefaultClear, Me.sepList, Me.miSearchList, Me.miRefreshList})
        Me.mnuDefaults.Name = "mnuDefaults"
        '
        'miDefaultSet
        '
        Me.miDefaultSet.Name = "miDefaultSet"
        Me.miDefaultSet.Text = "Set As Default Value"
        '
        'miDefaultClear
        '
        Me.miDefaultClear.Name = "miDefaultClear"
        Me.miDefaultClear.Text = "Clear Default Value"
        '
        'sepList
        '
        Me.sepList.Name = "sepList"
        '
        'miSearchList
        '
        Me.miSearchList.Name = "miSearchList"
        Me.miSearchList.Text = "Search List..."
        '
        'miRefreshList
        '
        Me.miRefreshList.Name = "miRefreshList"
        Me.miRefreshList.Text = "Refresh List"
        '
        'ctrlFlds
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ctrlFlds"
        Me.Size = New System.Drawing.Size(700, 500)
        Me.Panel1.ResumeLayout(False)
        Me.mnuDefaults.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
