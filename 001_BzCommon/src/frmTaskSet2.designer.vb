<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaskSet2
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.DeleteTask = New System.Windows.Forms.Button()
        Me.Submit = New System.Windows.Forms.Button()
        Me.Dgv = New Bz_Common.DataGridViewEX()
        Me.AddNowTask = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Dgv)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(796, 365)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.AddNowTask)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(796, 46)
        Me.Panel2.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DeleteTask)
        Me.Panel3.Controls.Add(Me.Submit)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 411)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(796, 45)
        Me.Panel3.TabIndex = 2
        '
        'DeleteTask
        '
        Me.DeleteTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteTask.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DeleteTask.Location = New System.Drawing.Point(709, 6)
        Me.DeleteTask.Name = "DeleteTask"
        Me.DeleteTask.Size = New System.Drawing.Size(75, 29)
        Me.DeleteTask.TabIndex = 4
        Me.DeleteTask.Text = "删除"
        Me.DeleteTask.UseVisualStyleBackColor = True
        '
        'Submit
        '
        Me.Submit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Submit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Submit.Location = New System.Drawing.Point(628, 6)
        Me.Submit.Name = "Submit"
        Me.Submit.Size = New System.Drawing.Size(75, 29)
        Me.Submit.TabIndex = 3
        Me.Submit.Text = "提交"
        Me.Submit.UseVisualStyleBackColor = True
        '
        'Dgv
        '
        Me.Dgv.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dgv.Location = New System.Drawing.Point(0, 0)
        Me.Dgv.Name = "Dgv"
        Me.Dgv.RowTemplate.Height = 23
        Me.Dgv.Size = New System.Drawing.Size(796, 365)
        Me.Dgv.TabIndex = 0
        '
        'AddNowTask
        '
        Me.AddNowTask.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AddNowTask.Location = New System.Drawing.Point(699, 6)
        Me.AddNowTask.Name = "AddNowTask"
        Me.AddNowTask.Size = New System.Drawing.Size(85, 30)
        Me.AddNowTask.TabIndex = 0
        Me.AddNowTask.Text = "添加当前"
        Me.AddNowTask.UseVisualStyleBackColor = True
        '
        'frmTaskSet2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 456)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "frmTaskSet2"
        Me.Text = "前置任务"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Dgv As DataGridViewEX
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents DeleteTask As Button
    Friend WithEvents Submit As Button
    Friend WithEvents AddNowTask As Button
End Class
