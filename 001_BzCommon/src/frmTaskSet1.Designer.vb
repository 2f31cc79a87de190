<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaskSet1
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TaskCode = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TaskName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TaskType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BeginDate = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DelayTime = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Note = New System.Windows.Forms.TextBox()
        Me.Submit = New System.Windows.Forms.Button()
        Me.Cancle = New System.Windows.Forms.Button()
        CType(Me.DelayTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "任务编号："
        '
        'TaskCode
        '
        Me.TaskCode.Location = New System.Drawing.Point(95, 20)
        Me.TaskCode.Name = "TaskCode"
        Me.TaskCode.Size = New System.Drawing.Size(290, 21)
        Me.TaskCode.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "任务名称："
        '
        'TaskName
        '
        Me.TaskName.Location = New System.Drawing.Point(95, 48)
        Me.TaskName.Name = "TaskName"
        Me.TaskName.Size = New System.Drawing.Size(290, 21)
        Me.TaskName.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "任务类别："
        '
        'TaskType
        '
        Me.TaskType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TaskType.FormattingEnabled = True
        Me.TaskType.Location = New System.Drawing.Point(95, 76)
        Me.TaskType.Name = "TaskType"
        Me.TaskType.Size = New System.Drawing.Size(290, 20)
        Me.TaskType.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "开始时间："
        '
        'BeginDate
        '
        Me.BeginDate.ShowCheckBox = True
        Me.BeginDate.Location = New System.Drawing.Point(95, 104)
        Me.BeginDate.Name = "BeginDate"
        Me.BeginDate.Size = New System.Drawing.Size(140, 21)
        Me.BeginDate.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "结束时间："
        '
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(95, 132)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(140, 21)
        Me.EndDate.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 164)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "延搁时间："
        '
        'DelayTime
        '
        Me.DelayTime.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.DelayTime.Location = New System.Drawing.Point(95, 160)
        Me.DelayTime.Name = "DelayTime"
        Me.DelayTime.Size = New System.Drawing.Size(140, 21)
        Me.DelayTime.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 192)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "备注："
        '
        'Note
        '
        Me.Note.Multiline = True
        Me.Note.Location = New System.Drawing.Point(95, 188)
        Me.Note.Name = "Note"
        Me.Note.Size = New System.Drawing.Size(290, 60)
        Me.Note.TabIndex = 13
        '
        'Submit
        '
        Me.Submit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Submit.Location = New System.Drawing.Point(210, 262)
        Me.Submit.Name = "Submit"
        Me.Submit.Size = New System.Drawing.Size(75, 29)
        Me.Submit.TabIndex = 14
        Me.Submit.Text = "保存"
        Me.Submit.UseVisualStyleBackColor = True
        '
        'Cancle
        '
        Me.Cancle.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cancle.Location = New System.Drawing.Point(300, 262)
        Me.Cancle.Name = "Cancle"
        Me.Cancle.Size = New System.Drawing.Size(75, 29)
        Me.Cancle.TabIndex = 15
        Me.Cancle.Text = "取消"
        Me.Cancle.UseVisualStyleBackColor = True
        '
        'frmTaskSet1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 305)
        Me.Controls.Add(Me.Cancle)
        Me.Controls.Add(Me.Submit)
        Me.Controls.Add(Me.Note)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DelayTime)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.EndDate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BeginDate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TaskType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TaskName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TaskCode)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTaskSet1"
        Me.Text = "任务步骤设置"
        CType(Me.DelayTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TaskCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TaskName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TaskType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BeginDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DelayTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Note As System.Windows.Forms.TextBox
    Friend WithEvents Submit As System.Windows.Forms.Button
    Friend WithEvents Cancle As System.Windows.Forms.Button
End Class
