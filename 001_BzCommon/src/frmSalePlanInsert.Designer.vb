<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSalePlanInsert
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TabSalePlan = New System.Windows.Forms.TabControl()
        Me.SinglePage = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.DgvS = New System.Windows.Forms.DataGridView()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.OriginalPrice = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SaleRebate = New System.Windows.Forms.NumericUpDown()
        Me.SalePrice = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.AddPrice = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.SaleOrder = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.FromPlace = New System.Windows.Forms.Label()
        Me.Model = New System.Windows.Forms.Label()
        Me.PName = New System.Windows.Forms.Label()
        Me.PCode = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ClearPlanS = New System.Windows.Forms.Button()
        Me.SubmitSingle = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.CombinationPage = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SubmitCom = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BeginDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PlanTitle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Quantity = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.BaseUnit = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.DgvMain = New Bz_Common.DataGridViewEX()
        Me.DgvGive = New Bz_Common.DataGridViewEX()
        Me.GroupBox2.SuspendLayout()
        Me.TabSalePlan.SuspendLayout()
        Me.SinglePage.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.DgvS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.SaleRebate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SalePrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.CombinationPage.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.Quantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvGive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 510)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(888, 10)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TabSalePlan)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(888, 470)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'TabSalePlan
        '
        Me.TabSalePlan.Controls.Add(Me.SinglePage)
        Me.TabSalePlan.Controls.Add(Me.CombinationPage)
        Me.TabSalePlan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabSalePlan.Location = New System.Drawing.Point(3, 17)
        Me.TabSalePlan.Name = "TabSalePlan"
        Me.TabSalePlan.SelectedIndex = 0
        Me.TabSalePlan.Size = New System.Drawing.Size(882, 450)
        Me.TabSalePlan.TabIndex = 0
        '
        'SinglePage
        '
        Me.SinglePage.Controls.Add(Me.Panel6)
        Me.SinglePage.Controls.Add(Me.Panel5)
        Me.SinglePage.Controls.Add(Me.Panel4)
        Me.SinglePage.Location = New System.Drawing.Point(4, 22)
        Me.SinglePage.Name = "SinglePage"
        Me.SinglePage.Padding = New System.Windows.Forms.Padding(3)
        Me.SinglePage.Size = New System.Drawing.Size(874, 424)
        Me.SinglePage.TabIndex = 0
        Me.SinglePage.Text = "单品种方案"
        Me.SinglePage.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel8)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(3, 13)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(868, 371)
        Me.Panel6.TabIndex = 2
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.GroupBox5)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(462, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(406, 371)
        Me.Panel8.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.DgvS)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(406, 371)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "价格列表"
        '
        'DgvS
        '
        Me.DgvS.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DgvS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvS.Location = New System.Drawing.Point(3, 17)
        Me.DgvS.Name = "DgvS"
        Me.DgvS.RowTemplate.Height = 23
        Me.DgvS.Size = New System.Drawing.Size(400, 351)
        Me.DgvS.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.GroupBox4)
        Me.Panel7.Controls.Add(Me.GroupBox3)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(462, 371)
        Me.Panel7.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Quantity)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.OriginalPrice)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.SaleRebate)
        Me.GroupBox4.Controls.Add(Me.SalePrice)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.AddPrice)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.SaleOrder)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 182)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(462, 189)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "方案价格"
        '
        'OriginalPrice
        '
        Me.OriginalPrice.AutoSize = True
        Me.OriginalPrice.Location = New System.Drawing.Point(92, 64)
        Me.OriginalPrice.Name = "OriginalPrice"
        Me.OriginalPrice.Size = New System.Drawing.Size(84, 16)
        Me.OriginalPrice.TabIndex = 8
        Me.OriginalPrice.Text = "按原价销售"
        Me.OriginalPrice.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(23, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 12)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "原价销售："
        '
        'SaleRebate
        '
        Me.SaleRebate.DecimalPlaces = 1
        Me.SaleRebate.Location = New System.Drawing.Point(92, 121)
        Me.SaleRebate.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.SaleRebate.Name = "SaleRebate"
        Me.SaleRebate.Size = New System.Drawing.Size(120, 21)
        Me.SaleRebate.TabIndex = 6
        '
        'SalePrice
        '
        Me.SalePrice.DecimalPlaces = 4
        Me.SalePrice.Location = New System.Drawing.Point(92, 92)
        Me.SalePrice.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.SalePrice.Name = "SalePrice"
        Me.SalePrice.Size = New System.Drawing.Size(120, 21)
        Me.SalePrice.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(23, 41)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "销售顺序："
        '
        'AddPrice
        '
        Me.AddPrice.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AddPrice.Location = New System.Drawing.Point(234, 121)
        Me.AddPrice.Name = "AddPrice"
        Me.AddPrice.Size = New System.Drawing.Size(93, 23)
        Me.AddPrice.TabIndex = 3
        Me.AddPrice.Text = "添加价格方案"
        Me.AddPrice.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 126)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 12)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "按指定折扣："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 96)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "按指定价格："
        '
        'SaleOrder
        '
        Me.SaleOrder.AutoSize = True
        Me.SaleOrder.Location = New System.Drawing.Point(92, 41)
        Me.SaleOrder.Name = "SaleOrder"
        Me.SaleOrder.Size = New System.Drawing.Size(35, 12)
        Me.SaleOrder.TabIndex = 0
        Me.SaleOrder.Text = "第1个"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BaseUnit)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.FromPlace)
        Me.GroupBox3.Controls.Add(Me.Model)
        Me.GroupBox3.Controls.Add(Me.PName)
        Me.GroupBox3.Controls.Add(Me.PCode)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(462, 182)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "方案商品"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(82, 124)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(11, 12)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "-"
        '
        'FromPlace
        '
        Me.FromPlace.AutoSize = True
        Me.FromPlace.Location = New System.Drawing.Point(82, 99)
        Me.FromPlace.Name = "FromPlace"
        Me.FromPlace.Size = New System.Drawing.Size(11, 12)
        Me.FromPlace.TabIndex = 13
        Me.FromPlace.Text = "-"
        '
        'Model
        '
        Me.Model.AutoSize = True
        Me.Model.Location = New System.Drawing.Point(82, 75)
        Me.Model.Name = "Model"
        Me.Model.Size = New System.Drawing.Size(11, 12)
        Me.Model.TabIndex = 12
        Me.Model.Text = "-"
        '
        'PName
        '
        Me.PName.AutoSize = True
        Me.PName.Location = New System.Drawing.Point(82, 51)
        Me.PName.Name = "PName"
        Me.PName.Size = New System.Drawing.Size(11, 12)
        Me.PName.TabIndex = 11
        Me.PName.Text = "-"
        '
        'PCode
        '
        Me.PCode.Location = New System.Drawing.Point(82, 23)
        Me.PCode.Name = "PCode"
        Me.PCode.Size = New System.Drawing.Size(301, 21)
        Me.PCode.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 99)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "生产厂家："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(38, 75)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "规格："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 123)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "批准文号："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 51)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "商品名称："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "商品编码："
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ClearPlanS)
        Me.Panel5.Controls.Add(Me.SubmitSingle)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(3, 384)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(868, 37)
        Me.Panel5.TabIndex = 1
        '
        'ClearPlanS
        '
        Me.ClearPlanS.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ClearPlanS.Location = New System.Drawing.Point(85, 6)
        Me.ClearPlanS.Name = "ClearPlanS"
        Me.ClearPlanS.Size = New System.Drawing.Size(67, 23)
        Me.ClearPlanS.TabIndex = 16
        Me.ClearPlanS.Text = "清空方案"
        Me.ClearPlanS.UseVisualStyleBackColor = True
        '
        'SubmitSingle
        '
        Me.SubmitSingle.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SubmitSingle.Location = New System.Drawing.Point(12, 6)
        Me.SubmitSingle.Name = "SubmitSingle"
        Me.SubmitSingle.Size = New System.Drawing.Size(67, 23)
        Me.SubmitSingle.TabIndex = 15
        Me.SubmitSingle.Text = "保存方案"
        Me.SubmitSingle.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(868, 10)
        Me.Panel4.TabIndex = 0
        '
        'CombinationPage
        '
        Me.CombinationPage.Controls.Add(Me.GroupBox7)
        Me.CombinationPage.Controls.Add(Me.GroupBox8)
        Me.CombinationPage.Controls.Add(Me.Panel2)
        Me.CombinationPage.Location = New System.Drawing.Point(4, 22)
        Me.CombinationPage.Name = "CombinationPage"
        Me.CombinationPage.Padding = New System.Windows.Forms.Padding(3)
        Me.CombinationPage.Size = New System.Drawing.Size(874, 424)
        Me.CombinationPage.TabIndex = 1
        Me.CombinationPage.Text = "组合赠送方案"
        Me.CombinationPage.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.DgvMain)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox7.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(868, 185)
        Me.GroupBox7.TabIndex = 3
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "主品种"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.DgvGive)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox8.Location = New System.Drawing.Point(3, 188)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(868, 194)
        Me.GroupBox8.TabIndex = 4
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "赠送品种"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.SubmitCom)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(3, 382)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(868, 39)
        Me.Panel2.TabIndex = 1
        '
        'SubmitCom
        '
        Me.SubmitCom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SubmitCom.Location = New System.Drawing.Point(12, 7)
        Me.SubmitCom.Name = "SubmitCom"
        Me.SubmitCom.Size = New System.Drawing.Size(67, 23)
        Me.SubmitCom.TabIndex = 16
        Me.SubmitCom.Text = "保存方案"
        Me.SubmitCom.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.EndDate)
        Me.GroupBox6.Controls.Add(Me.Label3)
        Me.GroupBox6.Controls.Add(Me.BeginDate)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.PlanTitle)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(888, 40)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "方案信息"
        '
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(741, 13)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(144, 21)
        Me.EndDate.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(675, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "结束时间："
        '
        'BeginDate
        '
        Me.BeginDate.Location = New System.Drawing.Point(528, 13)
        Me.BeginDate.Name = "BeginDate"
        Me.BeginDate.Size = New System.Drawing.Size(144, 21)
        Me.BeginDate.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(463, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "开始时间："
        '
        'PlanTitle
        '
        Me.PlanTitle.Location = New System.Drawing.Point(70, 13)
        Me.PlanTitle.Name = "PlanTitle"
        Me.PlanTitle.Size = New System.Drawing.Size(389, 21)
        Me.PlanTitle.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "方案标题："
        '
        'Quantity
        '
        Me.Quantity.DecimalPlaces = 4
        Me.Quantity.Location = New System.Drawing.Point(292, 41)
        Me.Quantity.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.Quantity.Name = "Quantity"
        Me.Quantity.Size = New System.Drawing.Size(121, 21)
        Me.Quantity.TabIndex = 10
        Me.Quantity.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Quantity.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(248, 46)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 12)
        Me.Label14.TabIndex = 9
        Me.Label14.Text = "数量："
        Me.Label14.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(38, 147)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 12)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "单位："
        '
        'BaseUnit
        '
        Me.BaseUnit.AutoSize = True
        Me.BaseUnit.Location = New System.Drawing.Point(82, 147)
        Me.BaseUnit.Name = "BaseUnit"
        Me.BaseUnit.Size = New System.Drawing.Size(11, 12)
        Me.BaseUnit.TabIndex = 16
        Me.BaseUnit.Text = "-"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(419, 46)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(29, 12)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "单位"
        Me.Label16.Visible = False
        '
        'DgvMain
        '
        Me.DgvMain.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvMain.Location = New System.Drawing.Point(3, 17)
        Me.DgvMain.Name = "DgvMain"
        Me.DgvMain.RowTemplate.Height = 23
        Me.DgvMain.Size = New System.Drawing.Size(862, 165)
        Me.DgvMain.TabIndex = 0
        '
        'DgvGive
        '
        Me.DgvGive.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DgvGive.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvGive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvGive.Location = New System.Drawing.Point(3, 17)
        Me.DgvGive.Name = "DgvGive"
        Me.DgvGive.RowTemplate.Height = 23
        Me.DgvGive.Size = New System.Drawing.Size(862, 174)
        Me.DgvGive.TabIndex = 1
        '
        'frmSalePlanInsert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 520)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmSalePlanInsert"
        Me.Text = "零售销售方案设置"
        Me.GroupBox2.ResumeLayout(False)
        Me.TabSalePlan.ResumeLayout(False)
        Me.SinglePage.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.DgvS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.SaleRebate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SalePrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.CombinationPage.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.Quantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvGive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TabSalePlan As System.Windows.Forms.TabControl
    Friend WithEvents SinglePage As System.Windows.Forms.TabPage
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents FromPlace As System.Windows.Forms.Label
    Friend WithEvents Model As System.Windows.Forms.Label
    Friend WithEvents PName As System.Windows.Forms.Label
    Friend WithEvents PCode As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents DgvS As System.Windows.Forms.DataGridView
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents CombinationPage As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents OriginalPrice As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents SaleRebate As System.Windows.Forms.NumericUpDown
    Friend WithEvents SalePrice As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents AddPrice As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents SaleOrder As System.Windows.Forms.Label
    Friend WithEvents ClearPlanS As System.Windows.Forms.Button
    Friend WithEvents SubmitSingle As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BeginDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PlanTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents DgvMain As Bz_Common.DataGridViewEX
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents DgvGive As Bz_Common.DataGridViewEX
    Friend WithEvents SubmitCom As System.Windows.Forms.Button
    Friend WithEvents Quantity As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents BaseUnit As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
End Class
