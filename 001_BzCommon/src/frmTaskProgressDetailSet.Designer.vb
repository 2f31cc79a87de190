<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaskProgressDetailSet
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Note = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FileLink = New System.Windows.Forms.LinkLabel()
        Me.AddFile = New System.Windows.Forms.Button()
        Me.CompleteTask = New System.Windows.Forms.CheckBox()
        Me.Progress = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Submit = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Progress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Note)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(499, 250)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Note
        '
        Me.Note.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Note.Location = New System.Drawing.Point(3, 17)
        Me.Note.Multiline = True
        Me.Note.Name = "Note"
        Me.Note.Size = New System.Drawing.Size(493, 230)
        Me.Note.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FileLink)
        Me.GroupBox2.Controls.Add(Me.AddFile)
        Me.GroupBox2.Controls.Add(Me.CompleteTask)
        Me.GroupBox2.Controls.Add(Me.Progress)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Submit)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 250)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(499, 76)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'FileLink
        '
        Me.FileLink.Location = New System.Drawing.Point(106, 43)
        Me.FileLink.Name = "FileLink"
        Me.FileLink.Size = New System.Drawing.Size(316, 24)
        Me.FileLink.TabIndex = 5
        '
        'AddFile
        '
        Me.AddFile.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AddFile.Location = New System.Drawing.Point(12, 43)
        Me.AddFile.Name = "AddFile"
        Me.AddFile.Size = New System.Drawing.Size(88, 27)
        Me.AddFile.TabIndex = 4
        Me.AddFile.Text = "添加相关附件"
        Me.AddFile.UseVisualStyleBackColor = True
        '
        'CompleteTask
        '
        Me.CompleteTask.AutoSize = True
        Me.CompleteTask.Location = New System.Drawing.Point(214, 19)
        Me.CompleteTask.Name = "CompleteTask"
        Me.CompleteTask.Size = New System.Drawing.Size(72, 16)
        Me.CompleteTask.TabIndex = 3
        Me.CompleteTask.Text = "任务完成"
        Me.CompleteTask.UseVisualStyleBackColor = True
        '
        'Progress
        '
        Me.Progress.Location = New System.Drawing.Point(69, 16)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(129, 21)
        Me.Progress.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "完成进度："
        '
        'Submit
        '
        Me.Submit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Submit.Location = New System.Drawing.Point(428, 40)
        Me.Submit.Name = "Submit"
        Me.Submit.Size = New System.Drawing.Size(59, 30)
        Me.Submit.TabIndex = 0
        Me.Submit.Text = "提交"
        Me.Submit.UseVisualStyleBackColor = True
        '
        'frmTaskProgressDetailSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 326)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTaskProgressDetailSet"
        Me.Text = "任务进度"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Progress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Submit As System.Windows.Forms.Button
    Friend WithEvents Note As System.Windows.Forms.TextBox
    Friend WithEvents Progress As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CompleteTask As System.Windows.Forms.CheckBox
    Friend WithEvents FileLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AddFile As System.Windows.Forms.Button
End Class
