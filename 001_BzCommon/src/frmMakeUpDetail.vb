''' <summary>
''' 采购补差单查看：只读显示一张补差单的表头与明细
''' </summary>
Public Class frmMakeUpDetail
    ''' <summary>
    ''' Set by the caller before the form is shown, since Load reads it. If no form has this FID,
    ''' the header fields keep their designer text and the grid binds an empty table.
    ''' </summary>
    Public FID As Long = 0 '补差单FID

    Private Sub frmMakeUpDetail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bind()
    End Sub

    ''' <summary>
    ''' Fills the header fields and rebuilds the grid from two queries on the same FID. Both queries
    ''' use inner joins, so a header whose client row is missing is not shown, and a line whose
    ''' product row is missing is left out.
    ''' </summary>
    Public Sub Bind()
        Dim p As New List(Of SqlParameter)
        p.Add(GetSqlParameter("@FID", SqlDbType.Int, FID))
        Dim header As DataTable = GetDataTableBySQL("Select f.FormNumber,c.ClientName,f.SystemDate,f.PurDate,f.TaxSum,IsNull(f.TaxPaidSum,0) as TaxPaidSum,f.Note from MakeUp_Form f join Clients c on f.ClientID=c.ClientID where f.FID=@FID", p)
        If header.Rows.Count > 0 Then
            FormNumber.Text = header.Rows(0)("FormNumber").ToString
            ClientName.Text = CNull(header.Rows(0)("ClientName"), "")
            SystemDate.Text = Format(header.Rows(0)("SystemDate"), "yyyy-MM-dd")
            ' PurDate may be NULL and is then shown blank instead of being formatted.
            PurDate.Text = If(IsDBNull(header.Rows(0)("PurDate")), "", Format(header.Rows(0)("PurDate"), "yyyy-MM-dd"))
            ' Amounts show with two decimals: a TaxSum of 1234.5 shows as 1234.50. The query
            ' already turns a NULL TaxPaidSum into 0.
            TaxSum.Text = Format(CNull2(header.Rows(0)("TaxSum"), 0), "0.00")
            TaxPaidSum.Text = Format(CNull2(header.Rows(0)("TaxPaidSum"), 0), "0.00")
            Note.Text = CNull(header.Rows(0)("Note"), "")
        End If

        Dim pd As New List(Of SqlParameter)
        pd.Add(GetSqlParameter("@FID", SqlDbType.Int, FID))
        ' bReverse comes back as 0 instead of NULL, so the CBool test at the end never meets
        ' DBNull. bReverse and DetailID both end up in hidden columns.
        Dim dt As DataTable = GetDataTableBySQL("Select p.PCode,p.PName,p.Model,p.FromPlace,p.BaseUnit,p.UnitType,fd.Quantity,fd.TaxPrice,fd.TaxTotal,fd.SubNote,IsNull(fd.bReverse,0) as bReverse,fd.DetailID from MakeUp_Detail fd 
            join Products p on fd.PID=p.PID where fd.FID=@FID", pd)
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim c As New DataGridViewTextBoxColumn
            For i As Integer = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "PCode" : .Columns.Add(NewTextColumn("商品编码", "PCode", 80, True, "", True, True, False))
                    Case "PName" : .Columns.Add(NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model" : .Columns.Add(NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace" : .Columns.Add(NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit" : .Columns.Add(NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False))
                    Case "UnitType" : .Columns.Add(NewTextColumn("剂型", "UnitType", 80, True, "", True, True, False))
                    ' The 0.#### format shows up to four decimals and drops trailing zeros:
                    ' 12.5000 shows as 12.5.
                    Case "Quantity" : .Columns.Add(NewTextColumn("数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "TaxPrice" : .Columns.Add(NewTextColumn("补差价", "TaxPrice", 80, True, "0.####", True, True, False))
                    Case "TaxTotal" : .Columns.Add(NewTextColumn("金额", "TaxTotal", 80, True, "0.####", True, True, False))
                    Case "SubNote" : .Columns.Add(NewTextColumn("备注", "SubNote", 200, True, "", True, True, False))
                    ' Any other field gets a hidden column named after it, which is what lets the
                    ' loop below find Cells("bReverse").
                    Case Else
                        c = New DataGridViewTextBoxColumn
                        c.DataPropertyName = dt.Columns(i).ColumnName
                        c.Name = dt.Columns(i).ColumnName
                        c.Visible = False
                        .Columns.Add(c)
                End Select
            Next
        End With
        SetDgvHeadCenter(Dgv)
        ' This runs after DataSource is set, since the grid's rows exist only once it is bound.
        For i As Integer = 0 To Dgv.Rows.Count - 1 '已冲票的行标灰
            If CBool(Dgv.Rows(i).Cells("bReverse").Value) Then Dgv.Rows(i).DefaultCellStyle.BackColor = Color.DarkGray
        Next
    End Sub
End Class
