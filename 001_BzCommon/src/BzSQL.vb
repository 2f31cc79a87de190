''' <summary>
''' The main database's helper as the screens call it: each member hands on to WeltaTro.BzSQL, whose
''' connectionString it uses.
''' </summary>
Public NotInheritable Class BzSQL
    Public Shared Function GetSqlParameter(name As String, type As SqlDbType, value As Object) As SqlParameter
        Return WeltaTro.BzSQL.GetParameter(name, value, type)
    End Function

    Public Shared Function GetSqlParameter(name As String, type As SqlDbType, size As Integer, value As Object) As SqlParameter
        Return WeltaTro.BzSQL.GetParameter(name, value, type, size)
    End Function

    Public Shared Function GetDataTable(sql As String) As DataTable
        Return WeltaTro.BzSQL.GetDataTable(sql)
    End Function

    Public Shared Function GetDataSet(sql As String, tableName As String) As DataSet
        Return WeltaTro.BzSQL.GetDataSet(sql)
    End Function

    Public Shared Function GetDataScalar(sql As String) As Object
        Return WeltaTro.BzSQL.GetSingle(sql)
    End Function

    ''' <summary>True when the SQL ran; an error is shown and gives False.</summary>
    Public Shared Function ExecSQL(sql As String) As Boolean
        Try
            WeltaTro.BzSQL.ExecuteSql(sql)
            Return True
        Catch ex As Exception
            ShowErr(ex.Message)
            Return False
        End Try
    End Function

    Public Shared Function GetDataTableBySQL(sql As String, params As List(Of SqlParameter)) As DataTable
        Return WeltaTro.BzSQL.GetDataTableBystrSQL(sql, params.ToArray)
    End Function

    Public Shared Function GetDataScalarBySQL(sql As String, params As List(Of SqlParameter)) As Object
        Return WeltaTro.BzSQL.GetSingleBystrSQL(sql, params.ToArray)
    End Function

    Public Shared Function ExecBySQL(sql As String, params As List(Of SqlParameter)) As Integer
        Return WeltaTro.BzSQL.ExecuteSql(sql, params.ToArray)
    End Function

    Public Shared Function GetDataTableByProcedure(proc As String, params As List(Of SqlParameter)) As DataTable
        Return WeltaTro.BzSQL.GetDataTableByProcedure(proc, params.ToArray)
    End Function

    Public Shared Function GetDataTableByProcedure(proc As String, params As SqlParameter()) As DataTable
        Return WeltaTro.BzSQL.GetDataTableByProcedure(proc, params)
    End Function

    Public Shared Function GetDataSetByProcedure(proc As String, params As List(Of SqlParameter)) As DataSet
        Return WeltaTro.BzSQL.GetDataSetByProcedure(proc, params.ToArray)
    End Function

    ''' <summary>
    ''' An " and ..." filter on the clients of alias tableAlias for the text the caller sends as @ClientCode, by
    ''' BzPop.PopClients' rule: digits match the code's start, Chinese text the name, other text the
    ''' phonetic initials. Empty text gives "".
    ''' </summary>
    Public Shared Function ClientCode_Search(text As String, tableAlias As String) As String
        If text = "" Then Return ""
        If IsNumeric(text) Then Return " and " & tableAlias & ".ClientCode like @ClientCode + '%'"
        If Asc(text) < 0 Then Return " and " & tableAlias & ".ClientName like '%' + @ClientCode + '%'"
        Return " and " & tableAlias & ".PYName like '%' + @ClientCode + '%'"
    End Function

    ''' <summary>
    ''' An " and ..." filter on the users of alias tableAlias for the text the caller sends as @UserCode: Chinese
    ''' text matches the name, other text the start of the login.
    ''' </summary>
    Public Shared Function UserCode_Search(text As String, tableAlias As String) As String
        If text = "" Then Return ""
        If Asc(text) < 0 Then Return " and " & tableAlias & ".UserName like '%' + @UserCode + '%'"
        Return " and " & tableAlias & ".LoginID like @UserCode + '%'"
    End Function

    ''' <summary>The selling unit of Level5Products l, as column BaseUnit.</summary>
    Public Shared Function GetBaseUnit() As String
        Return "CASE l.RetailUnitRate WHEN 1 THEN l.BaseUnit ELSE l.RetailUnit END AS BaseUnit"
    End Function
End Class

''' <summary>
''' The local database's helper: the same calls as BzSQL on localconnstr, handing on to WeltaTro.BzSQL's
''' overloads that take a connection string.
''' </summary>
Public NotInheritable Class BzLocal
    Public Shared localconnstr As String

    Public Shared Function GetDataSet(sql As String, tableName As String) As DataSet
        Return WeltaTro.BzSQL.GetDataSet(sql, localconnstr)
    End Function

    Public Shared Function GetDataTable(sql As String) As DataTable
        Return WeltaTro.BzSQL.GetDataTable(sql, localconnstr)
    End Function

    Public Shared Function GetDataTableBySQL(sql As String, params As List(Of SqlParameter)) As DataTable
        Return WeltaTro.BzSQL.GetDataTableBystrSQL(sql, params.ToArray, localconnstr)
    End Function

    Public Shared Function ExecSQL(sql As String) As Boolean
        Try
            WeltaTro.BzSQL.ExecuteSql(sql, localconnstr)
            Return True
        Catch ex As Exception
            ShowErr(ex.Message)
            Return False
        End Try
    End Function
End Class
