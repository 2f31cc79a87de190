<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPopPutOnList
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AllCheck = New System.Windows.Forms.CheckBox()
        Me.cancel = New System.Windows.Forms.Button()
        Me.confirm = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Dgv = New System.Windows.Forms.DataGridView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Seach = New System.Windows.Forms.Button()
        Me.Batch = New System.Windows.Forms.TextBox()
        Me.PCode = New System.Windows.Forms.TextBox()
        Me.NoEqual = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AllCheck)
        Me.GroupBox1.Controls.Add(Me.cancel)
        Me.GroupBox1.Controls.Add(Me.confirm)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 407)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(980, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'AllCheck
        '
        Me.AllCheck.AutoSize = True
        Me.AllCheck.Location = New System.Drawing.Point(160, 20)
        Me.AllCheck.Name = "AllCheck"
        Me.AllCheck.Size = New System.Drawing.Size(48, 16)
        Me.AllCheck.TabIndex = 2
        Me.AllCheck.Text = "全选"
        Me.AllCheck.UseVisualStyleBackColor = True
        '
        'cancel
        '
        Me.cancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cancel.Location = New System.Drawing.Point(83, 13)
        Me.cancel.Name = "cancel"
        Me.cancel.Size = New System.Drawing.Size(66, 29)
        Me.cancel.TabIndex = 1
        Me.cancel.Text = "取消"
        Me.cancel.UseVisualStyleBackColor = True
        '
        'confirm
        '
        Me.confirm.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.confirm.Location = New System.Drawing.Point(8, 12)
        Me.confirm.Name = "confirm"
        Me.confirm.Size = New System.Drawing.Size(66, 29)
        Me.confirm.TabIndex = 0
        Me.confirm.Text = "确认"
        Me.confirm.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Dgv)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 45)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(980, 362)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'Dgv
        '
        Me.Dgv.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dgv.Location = New System.Drawing.Point(3, 17)
        Me.Dgv.Name = "Dgv"
        Me.Dgv.RowTemplate.Height = 23
        Me.Dgv.Size = New System.Drawing.Size(974, 342)
        Me.Dgv.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Seach)
        Me.GroupBox3.Controls.Add(Me.Batch)
        Me.GroupBox3.Controls.Add(Me.PCode)
        Me.GroupBox3.Controls.Add(Me.NoEqual)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(980, 45)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'Seach
        '
        Me.Seach.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Seach.Location = New System.Drawing.Point(552, 14)
        Me.Seach.Name = "Seach"
        Me.Seach.Size = New System.Drawing.Size(75, 23)
        Me.Seach.TabIndex = 5
        Me.Seach.Text = "查询"
        Me.Seach.UseVisualStyleBackColor = True
        '
        'Batch
        '
        Me.Batch.Location = New System.Drawing.Point(308, 16)
        Me.Batch.Name = "Batch"
        Me.Batch.Size = New System.Drawing.Size(160, 21)
        Me.Batch.TabIndex = 4
        '
        'PCode
        '
        Me.PCode.Location = New System.Drawing.Point(83, 16)
        Me.PCode.Name = "PCode"
        Me.PCode.Size = New System.Drawing.Size(172, 21)
        Me.PCode.TabIndex = 3
        '
        'NoEqual
        '
        Me.NoEqual.AutoSize = True
        Me.NoEqual.Location = New System.Drawing.Point(474, 18)
        Me.NoEqual.Name = "NoEqual"
        Me.NoEqual.Size = New System.Drawing.Size(72, 16)
        Me.NoEqual.TabIndex = 2
        Me.NoEqual.Text = "数量不等"
        Me.NoEqual.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(261, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "批号："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "商品名称："
        '
        'frmPopPutOnList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 455)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmPopPutOnList"
        Me.Text = "上架产品目录"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents confirm As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Dgv As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Seach As System.Windows.Forms.Button
    Friend WithEvents Batch As System.Windows.Forms.TextBox
    Friend WithEvents PCode As System.Windows.Forms.TextBox
    Friend WithEvents NoEqual As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AllCheck As System.Windows.Forms.CheckBox
End Class
