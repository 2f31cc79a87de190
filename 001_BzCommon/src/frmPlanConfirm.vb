' Shows a table of plan lines in a read-only grid and lets the user confirm or cancel them. The
' caller must set dt before the form loads, because Load binds it straight away. After the form
' closes, the caller reads IsConfirm. Recognised columns become visible columns with Chinese
' captions and fixed widths and formats. Every other column is added hidden, so its values stay
' readable by name. Rows with a nonzero FID are painted yellow.
Imports Bz_Common.BzDgv
Public Class frmPlanConfirm
    ''' <summary>
    ''' Only Confirm_Click sets this, so closing by Cancel or the window's close box leaves it
    ''' False.
    ''' </summary>
    Public IsConfirm As Boolean = False
    ''' <summary>
    ''' Bind reads it on Load without a null check, so a form shown with dt unset fails there.
    ''' </summary>
    Public dt As DataTable

    Private Sub frmPlanConfirm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Bind()
        Me.Confirm.Select()
        Me.Confirm.Focus()
    End Sub

    Private Sub Bind()
        With Dgv
            .Columns.Clear()
            .MultiSelect = False
            .AutoGenerateColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .DataSource = dt.DefaultView
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            Dim txt As New DataGridViewTextBoxColumn
            For i = 0 To dt.Columns.Count - 1
                Select Case dt.Columns(i).ColumnName
                    Case "PCode5" : .Columns.Add(NewTextColumn("商品编码", "PCode5", 80, True, "", True, True, False))
                    Case "PName" : .Columns.Add(NewTextColumn("商品名称", "PName", 160, True, "", True, True, False))
                    Case "Model" : .Columns.Add(NewTextColumn("规格", "Model", 80, True, "", True, True, False))
                    Case "FromPlace" : .Columns.Add(NewTextColumn("生产厂商", "FromPlace", 120, True, "", True, True, False))
                    Case "BaseUnit" : .Columns.Add(NewTextColumn("单位", "BaseUnit", 40, True, "", True, True, False))
                    ' "0.####" shows up to four decimals, so 2.5 displays as 2.5, and the Price
                    ' format below forces at least two, so 3.5 displays as 3.50.
                    Case "Quantity" : .Columns.Add(NewTextColumn("数量", "Quantity", 80, True, "0.####", True, True, False))
                    Case "Price" : .Columns.Add(NewTextColumn("单价", "Price", 80, True, "0.00##", True, True, False))
                    Case "TaxTotal" : .Columns.Add(NewTextColumn("金额", "TaxTotal", 80, True, "0.00", True, True, False))
                    ' Unlisted columns, FID included, are still bound here, which the colouring
                    ' loop relies on when it reads Cells("FID"); dt without an FID column makes
                    ' that loop throw.
                    Case Else
                        txt = New DataGridViewTextBoxColumn
                        txt.DataPropertyName = dt.Columns(i).ColumnName
                        txt.Name = dt.Columns(i).ColumnName
                        txt.Visible = False
                        .Columns.Add(txt)
                End Select
            Next
        End With

        SetDgvHeadCenter(Dgv)

        ' This runs after DataSource is set, so Rows already mirrors dt's view, and an empty FID
        ' is compared through CNull2 with 0 as its fallback.
        For i = 0 To Dgv.Rows.Count - 1
            If CNull2(Dgv.Rows.Item(i).Cells("FID").Value, 0) <> 0 Then
                Dgv.Rows.Item(i).DefaultCellStyle.BackColor = Color.Yellow
            End If
        Next
    End Sub


    Private Sub Confirm_Click(sender As Object, e As EventArgs) Handles Confirm.Click
        Me.IsConfirm = True
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
