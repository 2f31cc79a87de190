<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSalesPCLimit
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
        Me.SeachAll = New System.Windows.Forms.Button()
        Me.DeleteRelation = New System.Windows.Forms.Button()
        Me.AddRelation = New System.Windows.Forms.Button()
        Me.SearchClient = New System.Windows.Forms.Button()
        Me.ClientCode = New System.Windows.Forms.TextBox()
        Me.CAllCheck = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.StoreType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SearchProduct = New System.Windows.Forms.Button()
        Me.FromPlace = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PAllCheck = New System.Windows.Forms.CheckBox()
        Me.PCode = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DgvP = New Bz_Common.DataGridViewEX()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DgvC = New Bz_Common.DataGridViewEX()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Area = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnArea = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Sales = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DgvP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DgvC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Sales)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.SeachAll)
        Me.GroupBox1.Controls.Add(Me.DeleteRelation)
        Me.GroupBox1.Controls.Add(Me.AddRelation)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1071, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'SeachAll
        '
        Me.SeachAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SeachAll.Location = New System.Drawing.Point(218, 14)
        Me.SeachAll.Name = "SeachAll"
        Me.SeachAll.Size = New System.Drawing.Size(96, 23)
        Me.SeachAll.TabIndex = 10
        Me.SeachAll.Text = "获取已绑定"
        Me.SeachAll.UseVisualStyleBackColor = True
        '
        'DeleteRelation
        '
        Me.DeleteRelation.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DeleteRelation.Location = New System.Drawing.Point(429, 14)
        Me.DeleteRelation.Name = "DeleteRelation"
        Me.DeleteRelation.Size = New System.Drawing.Size(96, 23)
        Me.DeleteRelation.TabIndex = 9
        Me.DeleteRelation.Text = "删除关系"
        Me.DeleteRelation.UseVisualStyleBackColor = True
        '
        'AddRelation
        '
        Me.AddRelation.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AddRelation.Location = New System.Drawing.Point(329, 14)
        Me.AddRelation.Name = "AddRelation"
        Me.AddRelation.Size = New System.Drawing.Size(96, 23)
        Me.AddRelation.TabIndex = 8
        Me.AddRelation.Text = "添加关系"
        Me.AddRelation.UseVisualStyleBackColor = True
        '
        'SearchClient
        '
        Me.SearchClient.Location = New System.Drawing.Point(387, 26)
        Me.SearchClient.Name = "SearchClient"
        Me.SearchClient.Size = New System.Drawing.Size(61, 23)
        Me.SearchClient.TabIndex = 12
        Me.SearchClient.Text = "搜索客户"
        Me.SearchClient.UseVisualStyleBackColor = True
        '
        'ClientCode
        '
        Me.ClientCode.Location = New System.Drawing.Point(70, 2)
        Me.ClientCode.Name = "ClientCode"
        Me.ClientCode.Size = New System.Drawing.Size(309, 21)
        Me.ClientCode.TabIndex = 5
        '
        'CAllCheck
        '
        Me.CAllCheck.AutoSize = True
        Me.CAllCheck.Location = New System.Drawing.Point(387, 4)
        Me.CAllCheck.Name = "CAllCheck"
        Me.CAllCheck.Size = New System.Drawing.Size(72, 16)
        Me.CAllCheck.TabIndex = 11
        Me.CAllCheck.Text = "客户全选"
        Me.CAllCheck.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "客户信息："
        '
        'StoreType
        '
        Me.StoreType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StoreType.FormattingEnabled = True
        Me.StoreType.Items.AddRange(New Object() {"直营店", "加盟店"})
        Me.StoreType.Location = New System.Drawing.Point(70, 29)
        Me.StoreType.Name = "StoreType"
        Me.StoreType.Size = New System.Drawing.Size(85, 20)
        Me.StoreType.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "企业类型："
        '
        'SearchProduct
        '
        Me.SearchProduct.Location = New System.Drawing.Point(342, 27)
        Me.SearchProduct.Name = "SearchProduct"
        Me.SearchProduct.Size = New System.Drawing.Size(61, 23)
        Me.SearchProduct.TabIndex = 10
        Me.SearchProduct.Text = "搜索商品"
        Me.SearchProduct.UseVisualStyleBackColor = True
        '
        'FromPlace
        '
        Me.FromPlace.Location = New System.Drawing.Point(78, 29)
        Me.FromPlace.Name = "FromPlace"
        Me.FromPlace.Size = New System.Drawing.Size(244, 21)
        Me.FromPlace.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "商品信息："
        '
        'PAllCheck
        '
        Me.PAllCheck.AutoSize = True
        Me.PAllCheck.Location = New System.Drawing.Point(343, 4)
        Me.PAllCheck.Name = "PAllCheck"
        Me.PAllCheck.Size = New System.Drawing.Size(72, 16)
        Me.PAllCheck.TabIndex = 10
        Me.PAllCheck.Text = "商品全选"
        Me.PAllCheck.UseVisualStyleBackColor = True
        '
        'PCode
        '
        Me.PCode.Location = New System.Drawing.Point(78, 3)
        Me.PCode.Name = "PCode"
        Me.PCode.Size = New System.Drawing.Size(244, 21)
        Me.PCode.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "生产厂商："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DgvP)
        Me.GroupBox2.Controls.Add(Me.Panel2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox2.Location = New System.Drawing.Point(0, 48)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(581, 456)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "商品"
        '
        'DgvP
        '
        Me.DgvP.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DgvP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvP.Location = New System.Drawing.Point(3, 73)
        Me.DgvP.Name = "DgvP"
        Me.DgvP.RowTemplate.Height = 23
        Me.DgvP.Size = New System.Drawing.Size(575, 380)
        Me.DgvP.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PCode)
        Me.Panel2.Controls.Add(Me.SearchProduct)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.FromPlace)
        Me.Panel2.Controls.Add(Me.PAllCheck)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 17)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(575, 56)
        Me.Panel2.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.DgvC)
        Me.GroupBox3.Controls.Add(Me.Panel5)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(581, 48)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(490, 456)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "客户"
        '
        'DgvC
        '
        Me.DgvC.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DgvC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvC.Location = New System.Drawing.Point(3, 73)
        Me.DgvC.Name = "DgvC"
        Me.DgvC.RowTemplate.Height = 23
        Me.DgvC.Size = New System.Drawing.Size(484, 380)
        Me.DgvC.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Area)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.btnArea)
        Me.Panel5.Controls.Add(Me.StoreType)
        Me.Panel5.Controls.Add(Me.CAllCheck)
        Me.Panel5.Controls.Add(Me.SearchClient)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.ClientCode)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 17)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(484, 56)
        Me.Panel5.TabIndex = 1
        '
        'Area
        '
        Me.Area.Location = New System.Drawing.Point(196, 28)
        Me.Area.Name = "Area"
        Me.Area.Size = New System.Drawing.Size(160, 21)
        Me.Area.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(160, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "区域："
        '
        'btnArea
        '
        Me.btnArea.Location = New System.Drawing.Point(360, 27)
        Me.btnArea.Name = "btnArea"
        Me.btnArea.Size = New System.Drawing.Size(21, 23)
        Me.btnArea.TabIndex = 14
        Me.btnArea.Text = "》"
        Me.btnArea.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "业务员："
        '
        'Sales
        '
        Me.Sales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sales.FormattingEnabled = True
        Me.Sales.Location = New System.Drawing.Point(60, 15)
        Me.Sales.Name = "Sales"
        Me.Sales.Size = New System.Drawing.Size(141, 20)
        Me.Sales.TabIndex = 12
        '
        'frmSalesPCLimit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1071, 504)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmSalesPCLimit"
        Me.Text = "销售控制"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DgvP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.DgvC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ClientCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FromPlace As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PCode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StoreType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SearchClient As System.Windows.Forms.Button
    Friend WithEvents CAllCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PAllCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DeleteRelation As System.Windows.Forms.Button
    Friend WithEvents AddRelation As System.Windows.Forms.Button
    Friend WithEvents SearchProduct As System.Windows.Forms.Button
    Friend WithEvents DgvC As Bz_Common.DataGridViewEX
    Friend WithEvents DgvP As Bz_Common.DataGridViewEX
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Area As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnArea As System.Windows.Forms.Button
    Friend WithEvents SeachAll As System.Windows.Forms.Button
    Friend WithEvents Sales As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
