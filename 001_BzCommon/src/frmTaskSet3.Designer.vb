<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaskSet3
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Dgv = New System.Windows.Forms.DataGridView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PreTask = New System.Windows.Forms.Button()
        Me.DeleteTask = New System.Windows.Forms.Button()
        Me.EditTask = New System.Windows.Forms.Button()
        Me.NewTask = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Dgv)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(569, 323)
        Me.Panel1.TabIndex = 0
        '
        'Dgv
        '
        Me.Dgv.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dgv.Location = New System.Drawing.Point(0, 0)
        Me.Dgv.Name = "Dgv"
        Me.Dgv.RowTemplate.Height = 23
        Me.Dgv.Size = New System.Drawing.Size(569, 323)
        Me.Dgv.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PreTask)
        Me.Panel2.Controls.Add(Me.DeleteTask)
        Me.Panel2.Controls.Add(Me.EditTask)
        Me.Panel2.Controls.Add(Me.NewTask)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 323)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(569, 66)
        Me.Panel2.TabIndex = 1
        '
        'PreTask
        '
        Me.PreTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreTask.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.PreTask.Location = New System.Drawing.Point(309, 20)
        Me.PreTask.Name = "PreTask"
        Me.PreTask.Size = New System.Drawing.Size(75, 29)
        Me.PreTask.TabIndex = 3
        Me.PreTask.Text = "前置任务"
        Me.PreTask.UseVisualStyleBackColor = True
        '
        'DeleteTask
        '
        Me.DeleteTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteTask.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DeleteTask.Location = New System.Drawing.Point(481, 20)
        Me.DeleteTask.Name = "DeleteTask"
        Me.DeleteTask.Size = New System.Drawing.Size(75, 29)
        Me.DeleteTask.TabIndex = 2
        Me.DeleteTask.Text = "删除"
        Me.DeleteTask.UseVisualStyleBackColor = True
        '
        'EditTask
        '
        Me.EditTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditTask.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.EditTask.Location = New System.Drawing.Point(395, 20)
        Me.EditTask.Name = "EditTask"
        Me.EditTask.Size = New System.Drawing.Size(75, 29)
        Me.EditTask.TabIndex = 1
        Me.EditTask.Text = "编辑"
        Me.EditTask.UseVisualStyleBackColor = True
        '
        'NewTask
        '
        Me.NewTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewTask.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.NewTask.Location = New System.Drawing.Point(223, 20)
        Me.NewTask.Name = "NewTask"
        Me.NewTask.Size = New System.Drawing.Size(75, 29)
        Me.NewTask.TabIndex = 0
        Me.NewTask.Text = "新增步骤"
        Me.NewTask.UseVisualStyleBackColor = True
        '
        'frmTaskSet3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 389)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "frmTaskSet3"
        Me.Text = "步骤"
        Me.Panel1.ResumeLayout(False)
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Dgv As System.Windows.Forms.DataGridView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DeleteTask As System.Windows.Forms.Button
    Friend WithEvents EditTask As System.Windows.Forms.Button
    Friend WithEvents NewTask As System.Windows.Forms.Button
    Friend WithEvents PreTask As System.Windows.Forms.Button
End Class
