<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductThing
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ExecutorName = New System.Windows.Forms.TextBox()
        Me.Status = New System.Windows.Forms.CheckBox()
        Me.IsOver = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NewThing = New System.Windows.Forms.Button()
        Me.PName = New System.Windows.Forms.TextBox()
        Me.BTSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Dgv = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.设置失效ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.添加信息ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ExecutorName)
        Me.Panel1.Controls.Add(Me.Status)
        Me.Panel1.Controls.Add(Me.IsOver)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.NewThing)
        Me.Panel1.Controls.Add(Me.PName)
        Me.Panel1.Controls.Add(Me.BTSearch)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(909, 47)
        Me.Panel1.TabIndex = 0
        '
        'ExecutorName
        '
        Me.ExecutorName.Location = New System.Drawing.Point(438, 13)
        Me.ExecutorName.Name = "ExecutorName"
        Me.ExecutorName.Size = New System.Drawing.Size(126, 21)
        Me.ExecutorName.TabIndex = 18
        '
        'Status
        '
        Me.Status.AutoSize = True
        Me.Status.Location = New System.Drawing.Point(658, 15)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(48, 16)
        Me.Status.TabIndex = 17
        Me.Status.Text = "失效"
        Me.Status.UseVisualStyleBackColor = True
        '
        'IsOver
        '
        Me.IsOver.AutoSize = True
        Me.IsOver.Location = New System.Drawing.Point(579, 15)
        Me.IsOver.Name = "IsOver"
        Me.IsOver.Size = New System.Drawing.Size(72, 16)
        Me.IsOver.TabIndex = 16
        Me.IsOver.Text = "是否完成"
        Me.IsOver.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(362, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "管理负责人："
        '
        'NewThing
        '
        Me.NewThing.Location = New System.Drawing.Point(801, 10)
        Me.NewThing.Name = "NewThing"
        Me.NewThing.Size = New System.Drawing.Size(72, 23)
        Me.NewThing.TabIndex = 7
        Me.NewThing.Text = "新增"
        Me.NewThing.UseVisualStyleBackColor = True
        '
        'PName
        '
        Me.PName.Location = New System.Drawing.Point(87, 13)
        Me.PName.Name = "PName"
        Me.PName.Size = New System.Drawing.Size(268, 21)
        Me.PName.TabIndex = 6
        '
        'BTSearch
        '
        Me.BTSearch.Location = New System.Drawing.Point(723, 11)
        Me.BTSearch.Name = "BTSearch"
        Me.BTSearch.Size = New System.Drawing.Size(72, 23)
        Me.BTSearch.TabIndex = 5
        Me.BTSearch.Text = "搜索"
        Me.BTSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "商品信息："
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 496)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(909, 19)
        Me.Panel2.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Dgv)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 47)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(909, 449)
        Me.Panel3.TabIndex = 2
        '
        'Dgv
        '
        Me.Dgv.BackgroundColor = System.Drawing.SystemColors.Control
        Me.Dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Dgv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dgv.Location = New System.Drawing.Point(0, 0)
        Me.Dgv.Name = "Dgv"
        Me.Dgv.RowTemplate.Height = 23
        Me.Dgv.Size = New System.Drawing.Size(909, 449)
        Me.Dgv.TabIndex = 2
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.设置失效ToolStripMenuItem, Me.添加信息ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(125, 48)
        '
        '设置失效ToolStripMenuItem
        '
        Me.设置失效ToolStripMenuItem.Name = "设置失效ToolStripMenuItem"
        Me.设置失效ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.设置失效ToolStripMenuItem.Text = "设置失效"
        '
        '添加信息ToolStripMenuItem
        '
        Me.添加信息ToolStripMenuItem.Name = "添加信息ToolStripMenuItem"
        Me.添加信息ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.添加信息ToolStripMenuItem.Text = "添加信息"
        '
        'frmProductThing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(909, 515)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmProductThing"
        Me.Text = "商品记事本"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        CType(Me.Dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PName As System.Windows.Forms.TextBox
    Friend WithEvents BTSearch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Dgv As System.Windows.Forms.DataGridView
    Friend WithEvents NewThing As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents IsOver As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 设置失效ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 添加信息ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Status As System.Windows.Forms.CheckBox
    Friend WithEvents ExecutorName As System.Windows.Forms.TextBox
End Class
