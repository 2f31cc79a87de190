<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSalePlanUpdate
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
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BeginDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PlanTitle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Update = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(315, 39)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(144, 21)
        Me.EndDate.TabIndex = 24
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(249, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "结束时间："
        '
        'BeginDate
        '
        Me.BeginDate.Location = New System.Drawing.Point(68, 39)
        Me.BeginDate.Name = "BeginDate"
        Me.BeginDate.Size = New System.Drawing.Size(144, 21)
        Me.BeginDate.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "开始时间："
        '
        'PlanTitle
        '
        Me.PlanTitle.Location = New System.Drawing.Point(70, 12)
        Me.PlanTitle.Name = "PlanTitle"
        Me.PlanTitle.Size = New System.Drawing.Size(389, 21)
        Me.PlanTitle.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "方案标题："
        '
        'Update
        '
        Me.Update.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Update.Location = New System.Drawing.Point(383, 66)
        Me.Update.Name = "Update"
        Me.Update.Size = New System.Drawing.Size(75, 23)
        Me.Update.TabIndex = 25
        Me.Update.Text = "修改"
        Me.Update.UseVisualStyleBackColor = True
        '
        'frmSalePlanUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 96)
        Me.Controls.Add(Me.Update)
        Me.Controls.Add(Me.EndDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BeginDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PlanTitle)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSalePlanUpdate"
        Me.Text = "修改销售方案"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EndDate As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents BeginDate As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents PlanTitle As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Update As Button
End Class
