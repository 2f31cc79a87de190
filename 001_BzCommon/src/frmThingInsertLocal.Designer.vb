<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThingInsertLocal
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
        Me.Model = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FromPlace = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PCode = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.SubMit = New System.Windows.Forms.Button()
        Me.IsOver = New System.Windows.Forms.CheckBox()
        Me.WarnCycle = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Things = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ExpiryDate = New System.Windows.Forms.DateTimePicker()
        Me.IsWarn = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NoteDate = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ClientName = New System.Windows.Forms.TextBox()
        Me.ExecutorName = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Model)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.FromPlace)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.PCode)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.PName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(531, 136)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "商品信息"
        '
        'Model
        '
        Me.Model.AutoSize = True
        Me.Model.Location = New System.Drawing.Point(93, 81)
        Me.Model.Name = "Model"
        Me.Model.Size = New System.Drawing.Size(0, 12)
        Me.Model.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "规格："
        '
        'FromPlace
        '
        Me.FromPlace.AutoSize = True
        Me.FromPlace.Location = New System.Drawing.Point(91, 104)
        Me.FromPlace.Name = "FromPlace"
        Me.FromPlace.Size = New System.Drawing.Size(0, 12)
        Me.FromPlace.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "生产厂商："
        '
        'PCode
        '
        Me.PCode.AutoSize = True
        Me.PCode.Location = New System.Drawing.Point(93, 26)
        Me.PCode.Name = "PCode"
        Me.PCode.Size = New System.Drawing.Size(0, 12)
        Me.PCode.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "商品编码："
        '
        'PName
        '
        Me.PName.Location = New System.Drawing.Point(93, 49)
        Me.PName.Name = "PName"
        Me.PName.Size = New System.Drawing.Size(362, 21)
        Me.PName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "商品信息："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ExecutorName)
        Me.GroupBox2.Controls.Add(Me.ClientName)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.SubMit)
        Me.GroupBox2.Controls.Add(Me.IsOver)
        Me.GroupBox2.Controls.Add(Me.WarnCycle)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Things)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.ExpiryDate)
        Me.GroupBox2.Controls.Add(Me.IsWarn)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.NoteDate)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(531, 235)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(226, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "管理负责人："
        '
        'SubMit
        '
        Me.SubMit.Location = New System.Drawing.Point(235, 201)
        Me.SubMit.Name = "SubMit"
        Me.SubMit.Size = New System.Drawing.Size(75, 23)
        Me.SubMit.TabIndex = 11
        Me.SubMit.Text = "提交"
        Me.SubMit.UseVisualStyleBackColor = True
        '
        'IsOver
        '
        Me.IsOver.AutoSize = True
        Me.IsOver.Location = New System.Drawing.Point(433, 48)
        Me.IsOver.Name = "IsOver"
        Me.IsOver.Size = New System.Drawing.Size(48, 16)
        Me.IsOver.TabIndex = 10
        Me.IsOver.Text = "完成"
        Me.IsOver.UseVisualStyleBackColor = True
        '
        'WarnCycle
        '
        Me.WarnCycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WarnCycle.FormattingEnabled = True
        Me.WarnCycle.Items.AddRange(New Object() {"", "每天", "每周", "每月", "每季度", "每半年", "每年"})
        Me.WarnCycle.Location = New System.Drawing.Point(87, 46)
        Me.WarnCycle.Name = "WarnCycle"
        Me.WarnCycle.Size = New System.Drawing.Size(121, 20)
        Me.WarnCycle.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "记事内容："
        '
        'Things
        '
        Me.Things.Location = New System.Drawing.Point(85, 96)
        Me.Things.Multiline = True
        Me.Things.Name = "Things"
        Me.Things.Size = New System.Drawing.Size(420, 99)
        Me.Things.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "提醒周期："
        '
        'ExpiryDate
        '
        Me.ExpiryDate.Location = New System.Drawing.Point(87, 21)
        Me.ExpiryDate.Name = "ExpiryDate"
        Me.ExpiryDate.Size = New System.Drawing.Size(121, 21)
        Me.ExpiryDate.TabIndex = 5
        '
        'IsWarn
        '
        Me.IsWarn.AutoSize = True
        Me.IsWarn.Location = New System.Drawing.Point(433, 23)
        Me.IsWarn.Name = "IsWarn"
        Me.IsWarn.Size = New System.Drawing.Size(72, 16)
        Me.IsWarn.TabIndex = 3
        Me.IsWarn.Text = "是否提醒"
        Me.IsWarn.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "有效期："
        '
        'NoteDate
        '
        Me.NoteDate.Location = New System.Drawing.Point(302, 21)
        Me.NoteDate.Name = "NoteDate"
        Me.NoteDate.Size = New System.Drawing.Size(121, 21)
        Me.NoteDate.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(214, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 12)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "最后提醒时间："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(25, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "供应商："
        '
        'ClientName
        '
        Me.ClientName.Location = New System.Drawing.Point(87, 70)
        Me.ClientName.Name = "ClientName"
        Me.ClientName.Size = New System.Drawing.Size(336, 21)
        Me.ClientName.TabIndex = 8
        '
        'ExecutorName
        '
        Me.ExecutorName.Location = New System.Drawing.Point(302, 45)
        Me.ExecutorName.Name = "ExecutorName"
        Me.ExecutorName.Size = New System.Drawing.Size(121, 21)
        Me.ExecutorName.TabIndex = 15
        '
        'frmThingInsert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(531, 371)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmThingInsert"
        Me.Text = "商品记事本设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Model As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FromPlace As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PCode As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsOver As System.Windows.Forms.CheckBox
    Friend WithEvents WarnCycle As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Things As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ExpiryDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents IsWarn As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NoteDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SubMit As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ExecutorName As System.Windows.Forms.TextBox
    Friend WithEvents ClientName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
