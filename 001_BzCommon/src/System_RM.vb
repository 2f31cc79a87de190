' Prints, previews and designs reports through a ReportMachine component using templates stored in
' the database, and uploads files over HTTP. Each RMPrint entry point creates the component and
' calls RM_FileRead to write the template for its TID to a file in the Template folder beside the
' executable. RM_PushData then converts every DataTable of the bound DataSet to an ADO Recordset
' with RM_DtToRs and registers it, after which the engine runs and the file is removed. Only the
' designer path writes the edited file back to the database through RM_FileSave before deleting
' it. BzUpLoadFile posts a local file to a configured upload URL and builds download addresses
' from a second configured URL.
Imports System.Data
Imports System.Data.SqlClient
Imports ADODB
''' <summary>
''' 报表外挂的模板设计器
''' </summary>
''' <remarks></remarks>
Public Class RMPrint
    ''' <summary>
    ''' When True, RM_FileRead fetches the template again every time and RM_FileDelete removes the
    ''' local copy after use; when False, an existing local file is reused and kept. No code in this
    ''' class assigns it, so it stays True.
    ''' </summary>
    Private bOpenRead As Boolean = True '是否打开时重新读取
    Private RMFFileName As String   '报表模板名称
    Private Gridds As DataSet       '模板绑定的数据
    ''' <summary>
    ''' Template key; it selects the database row in RM_FileRead and RM_FileSave and forms the local
    ''' file name.
    ''' </summary>
    Private TID As Integer

    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <param name="TemplateID">模板主键</param>
    ''' <param name="iGridds">模板绑定的数据</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal TemplateID As Integer, ByVal iGridds As DataSet)
        ' The local file name comes from the key, e.g. TemplateID 12 gives RPT12.rfm, so instances
        ' with the same key use the same file in the Template folder.
        TID = TemplateID
        Gridds = iGridds
        '打印
        RMFFileName = "RPT" & TemplateID & ".rfm"
    End Sub
    ''' <summary>
    ''' 添加Head数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RM_PushData_Head(ByVal RM As My_ReportMachine.ReportMachine)
        ' Builds a one-row table with two string columns and registers it under the data set name
        ' "Head"; RM_DtToRs reports its own failures in a message box and returns Nothing.
        Dim dt As New DataTable
        dt.Columns.Add("Reply", Type.GetType("System.String"))
        dt.Columns.Add("Sly", Type.GetType("System.String"))
        Dim dr As DataRow = dt.NewRow
        dr("Reply") = "sss"
        dr("Sly") = "dd"
        dt.Rows.Add(dr)
        Try
            Dim rs As ADODB.Recordset = RM_DtToRs(dt)
            RM.MAddData(rs, "Head")
        Catch ex As Exception
            Err.Raise(1, , "数据加载失败")
        End Try
    End Sub
    ''' <summary>
    ''' 报表预览-
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrintPreview()
        Try
            ' An empty DataSet stops before the engine is created; the raised error lands in the
            ' Catch below and is shown in a message box, not passed to the caller.
            If Gridds.Tables.Count = 0 Then Err.Raise(1, , "打印数据加载失败")
            ' Order matters: RM_FileRead must write the template file before its path goes to
            ' MPreview, and data must be pushed before the preview reads it.
            Dim RM As My_ReportMachine.ReportMachine = New My_ReportMachine.ReportMachine
            RM.MCreate(0)
            RM.MAddSn("XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX")
            Dim TemplateFilePath As String = RM_FileRead()
            '读取对象中的模板存储到用户文档的模板目录下面，并生成模板文件地址
            RM_PushData(RM)
            RM.MPreview(TemplateFilePath)

            ' Close and delete run only after the preview call returns; an exception earlier skips
            ' them.
            RM_Close(RM)
            RM_FileDelete()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "信息")
        End Try
    End Sub
    ''' <summary>
    ''' 打印,并且弹出窗口
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrintShowDialog()
        Try
            ' Same sequence as PrintPreview, but MPrint is called instead of MPreview.
            If Gridds.Tables.Count = 0 Then Err.Raise(1, , "打印数据加载失败")
            Dim RM As My_ReportMachine.ReportMachine = New My_ReportMachine.ReportMachine
            RM.MCreate(0)
            RM.MAddSn("XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX")
            Dim TemplateFilePath As String = RM_FileRead()
            '读取对象中的模板存储到用户文档的模板目录下面，并生成模板文件地址
            RM_PushData(RM)
            RM.MPrint(TemplateFilePath)
            RM_Close(RM)
            RM_FileDelete()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "信息")
        End Try
    End Sub
    ''' <summary>
    ''' 打印,不显示窗口
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Print(Optional ByVal PrinterName As String = "")
        Try
            If Gridds.Tables.Count = 0 Then Err.Raise(1, , "打印数据加载失败")
            Dim RM As My_ReportMachine.ReportMachine = New My_ReportMachine.ReportMachine
            RM.MCreate(0)
            RM.MAddSn("XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX")
            Dim TemplateFilePath As String = RM_FileRead()
            '读取对象中的模板存储到用户文档的模板目录下面，并生成模板文件地址
            RM_PushData(RM)
            ' PrinterName defaults to an empty string and is passed unchanged to the engine.
            RM.MPrintNoShow(TemplateFilePath, PrinterName, 0)
            RM_Close(RM)
            RM_FileDelete()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "信息")
        End Try
    End Sub
    ''' <summary>
    ''' 模板设计器
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrintDesign()
        Try
            ' Unlike the print paths, this does not require any tables in the DataSet, so a
            ' template can be edited with no data pushed.
            Dim RM As My_ReportMachine.ReportMachine = New My_ReportMachine.ReportMachine
            RM.MCreate(0)
            RM.MAddSn("XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX")
            Dim TemplateFilePath As String = RM_FileRead()
            '读取对象中的模板存储到用户文档的模板目录下面，并生成模板文件地址
            RM_PushData(RM)
            RM.MDesign(TemplateFilePath)
            ' MDesign returns when the designer closes; the edited file is then stored in the
            ' database, so RM_FileSave must run before RM_FileDelete removes it.
            RM_FileSave()
            RM.MClose()
            RM = Nothing
            RM_FileDelete()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "信息")
        End Try
    End Sub
    ''' <summary>
    ''' 关闭
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RM_Close(ByVal RM As My_ReportMachine.ReportMachine)
        ' Setting the parameter to Nothing clears only this local reference; the caller's variable
        ' is unchanged.
        RM.MClose()
        RM = Nothing
    End Sub
    ''' <summary>
    ''' 编辑模板时，将数据推到预览窗口
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RM_PushData(ByVal RM As My_ReportMachine.ReportMachine)
        Try
            ' Clears data sets and variables from earlier use so that only the current tables are
            ' registered.
            RM.MClearData()
            RM.MClearV()
            Dim rs As ADODB.Recordset
            Dim i As Integer
            ' Tables are named by position, the first T0, the second T1 and so on, so the template
            ' refers to data sets by these names and reordering tables changes which data each
            ' name gets.
            For i = 0 To Gridds.Tables.Count - 1 Step 1
                rs = RM_DtToRs(Gridds.Tables(i))
                If rs Is Nothing Then Err.Raise(1, , "数据加载失败")
                RM.MAddData(rs, "T" & i)
            Next
        Catch ex As Exception
            ' Every failure inside, including the Nothing check above, is re-raised with the same
            ' generic message, so the original error text is not passed on.
            Err.Raise(1, , "数据加载失败")
        End Try
    End Sub
    Public Sub RM_FileDelete()
        Dim FileName As String = Application.StartupPath & "\Template\" & RMFFileName
        ' The local file is removed only when templates are re-read on each open; otherwise it
        ' stays for the next RM_FileRead.
        If bOpenRead And My.Computer.FileSystem.FileExists(FileName) Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If
    End Sub
    ''' <summary>
    ''' 将模板写入数据库
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RM_FileSave()
        Dim com As New SqlCommand
        Dim tran As SqlTransaction = Nothing
        Try
            Dim FileName As String = Application.StartupPath & "\Template" & "\" & RMFFileName
            ' Reads the whole template file into a byte array sized from the stream length, e.g. a
            ' 2048-byte file fills indexes 0 to 2047.
            Dim fs As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim TemplateData(CInt(fs.Length) - 1) As Byte
            fs.Read(TemplateData, 0, fs.Length)
            fs.Dispose()
            conn.Open()
            ' The stored procedure runs in a transaction on the connection opened here; Finally
            ' closes it whatever the outcome.
            tran = conn.BeginTransaction
            com.Connection = conn
            com.Transaction = tran
            com.CommandType = CommandType.StoredProcedure
            com.CommandText = "sp_PrintTemplate"
            With com
                .Parameters.Clear()
                .Parameters.Add("@TID", SqlDbType.Int).Value = TID
                ' The bytes go as an Image parameter, the same data RM_FileRead later loads from
                ' the Template column.
                .Parameters.Add("@Template", SqlDbType.Image).Value = TemplateData
                .ExecuteNonQuery()
            End With
            tran.Commit()
        Catch ex As Exception
            ' The rollback undoes the stored procedure call when it fails; the error goes to the
            ' caller, which shows it and keeps the edited file.
            If tran IsNot Nothing Then tran.Rollback()
            Throw
        Finally
            conn.Close()
            com.Dispose()
            If tran IsNot Nothing Then tran.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' 读取模板
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RM_FileRead() As String
        Dim TemplatePath As String = Application.StartupPath & "\Template"
        Dim FileName As String = TemplatePath & "\" & RMFFileName
        '判断文件路径，不存在则创建
        If Not My.Computer.FileSystem.DirectoryExists(TemplatePath) Then
            My.Computer.FileSystem.CreateDirectory(TemplatePath)
        End If
        '判断文件，如果不是打开时重新读取，则直接返回文件名
        If Not bOpenRead And My.Computer.FileSystem.FileExists(FileName) Then
            Return FileName
        End If
        ' The key is an Integer, so the concatenated SQL contains only its digits.
        Dim TemplateData = BzSQL.GetDataScalar("Select Template from RPT_PrintTemplate where TID=" & TID)
        Try
            ' Both a DBNull result and Nothing fall back to the system template with the highest
            ' TID.
            If IsDBNull(TemplateData) Then
                '动态业务对象不存在，查找是否存在系统模板
                TemplateData = BzSQL.GetDataScalar("Select top 1 Template from SystemTemplate order by TID desc")
            Else
                If TemplateData Is Nothing Then
                    '动态业务对象不存在，查找是否存在系统模板
                    TemplateData = BzSQL.GetDataScalar("Select top 1 Template from SystemTemplate order by TID desc")
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

        ' If the fallback also finds nothing, loading fails; an empty byte array fails the same
        ' way below.
        If IsDBNull(TemplateData) Or IsNothing(TemplateData) Then Err.Raise(1, , "系统模版加载失败,对象SystemTemplate")
        Dim bs() As Byte = CType(TemplateData, Byte())
        If bs.Length > 0 Then
            ' File.Create overwrites any existing file, so the local copy matches the database row
            ' just read.
            Dim fs As IO.FileStream = IO.File.Create(FileName)
            fs.Write(bs, 0, bs.Length)
            fs.Dispose()
        Else
            Err.Raise(1, , "系统模版加载失败,对象SystemTemplate")
        End If
        Return FileName
    End Function

    ''' <summary>
    ''' 实现DataTable转换为ADO的Recordset数据
    ''' </summary>
    ''' <param name="DtTemp">待转像的DataTable数据</param>
    ''' <returns>成功返回Recordset数据，失败返回Nothing</returns>
    ''' <remarks></remarks>
    Public Function RM_DtToRs(ByVal DtTemp As DataTable) As ADODB.Recordset
        Try
            ' Builds a disconnected Recordset: all fields are appended first, then it is opened
            ' with no connection and filled row by row.
            Dim RsTemp As New ADODB.Recordset
            '定义RecordSet
            For Each Col As DataColumn In DtTemp.Columns
                Dim DataTypeTemp As DataTypeEnum = DataTypeEnum.adEmpty
                '定义行集的数据类型
                Select Case Col.DataType.ToString
                    Case "System.Boolean"
                        DataTypeTemp = DataTypeEnum.adBoolean
                    Case "System.Char"
                        DataTypeTemp = DataTypeEnum.adChar
                    Case "System.DateTime"
                        DataTypeTemp = DataTypeEnum.adDBTimeStamp
                    Case "System.Decimal"
                        DataTypeTemp = DataTypeEnum.adDouble
                    Case "System.Double"
                        DataTypeTemp = DataTypeEnum.adDouble
                    Case "System.Int16"
                        DataTypeTemp = DataTypeEnum.adSmallInt
                    Case "System.Int32"
                        DataTypeTemp = DataTypeEnum.adInteger
                    Case "System.Int64"
                        DataTypeTemp = DataTypeEnum.adBigInt
                    Case "System.Single"
                        DataTypeTemp = DataTypeEnum.adSingle
                    Case "System.String"
                        DataTypeTemp = DataTypeEnum.adVarChar
                    Case "System.Byte[]"
                        DataTypeTemp = DataTypeEnum.adVarBinary
                    Case "System.Object"
                        DataTypeTemp = DataTypeEnum.adVariant
                    Case "System.Guid" '选择隐藏独立主键的话，主键的类型将设置为Guid。在Rm里显示的话，将会将该字段遗弃掉。
                        DataTypeTemp = DataTypeEnum.adGUID
                    Case "System.Byte"
                        DataTypeTemp = DataTypeEnum.adUnsignedTinyInt
                    Case "System.SByte"
                        DataTypeTemp = DataTypeEnum.adTinyInt
                    Case "System.UInt16"
                        DataTypeTemp = DataTypeEnum.adUnsignedSmallInt
                    Case "System.UInt32"
                        DataTypeTemp = DataTypeEnum.adUnsignedInt
                    Case "System.UInt64"
                        DataTypeTemp = DataTypeEnum.adUnsignedBigInt
                End Select
                ' A column of any unlisted type, e.g. TimeSpan, raises here; the Catch shows the
                ' message and returns Nothing.
                If DataTypeTemp = DataTypeEnum.adEmpty Then Err.Raise(1, , "没有对应的数据类型")
                ' A defined size of -1 is passed for every field, and each field is nullable so
                ' DBNull cells can be copied.
                RsTemp.Fields.Append(Col.ColumnName, DataTypeTemp, -1, FieldAttributeEnum.adFldIsNullable)
            Next
            '定义数据的内容
            RsTemp.Open()
            Dim DataRowTemp As DataRow
            For Each DataRowTemp In DtTemp.Rows
                '为数据集添加一行
                RsTemp.AddNew()
                '对这新添加的一行中的每一个单元进行赋值
                For i As Integer = 0 To DtTemp.Columns.Count - 1
                    ' Cells are copied by position, which matches because fields were appended in
                    ' column order.
                    RsTemp.Fields(i).Value = DataRowTemp(i)
                Next

            Next
            Return RsTemp
        Catch ex As Exception
            ' Failures are shown to the user here and reach the caller only as Nothing.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "信息")
            Return Nothing
        End Try
    End Function




End Class
''' <summary>
'''     文件上传类
''' </summary>
''' <remarks></remarks>
Public Class BzUpLoadFile
    ''' <summary>
    ''' One WebClient per instance is reused for every upload.
    ''' </summary>
    Dim MyWebClient As New  System.Net.WebClient
    ''' <summary>
    ''' 文件上传
    ''' </summary>
    ''' <param name="FilePath">上传文件的路径，包括扩展名</param>
    ''' <param name="NewName">上传文件后重命名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpFile(ByVal FilePath As String, Optional ByVal NewName As String = "") As Boolean
        Try
            Dim FileName As String
            ' An empty NewName keeps the original file name, e.g. "C:\a\b.pdf" uploads as "b.pdf".
            ' The name is escaped into the query string.
            If NewName = "" Then
                FileName = My.Computer.FileSystem.GetName(FilePath)
            Else
                FileName = NewName
            End If
            ' A missing local file throws; like any upload error it is rethrown below as a new
            ' exception carrying only the message.
            If System.IO.File.Exists(FilePath) Then
                ' E.g. FileName "a b.pdf" is sent as ?filename=a%20b.pdf after the configured
                ' upload URL.
                MyWebClient.UploadFile(Module1.UpWebServerURL & "?filename=" & Uri.EscapeDataString(FileName), "POST", FilePath)
            Else
                Throw New Exception("文件不存在")
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Function GetDownAddress(ByVal FileName As String) As String
        ' Only the name part is appended, e.g. "C:\a\b.pdf" gives DlWebServerURL followed by
        ' "b.pdf", with no separator added.
        Return Module1.DlWebServerURL & My.Computer.FileSystem.GetName(FileName)
    End Function
    ''' <summary>
    ''' Returns the input with each character whose Asc code is negative replaced by the hex of its
    ''' two code bytes; all other characters are kept as they are.
    ''' </summary>
    Public Function URLEncoding(ByVal vstrIn As String)
        Dim strReturn As String = ""
        Dim i As Integer
        Dim ch As String
        Dim charCode As Integer, highByte As Integer, lowByte As Integer

        For i = 1 To vstrIn.Length
            ch = Mid(vstrIn, i, 1)
            If Asc(ch) < 0 Then
                charCode = Asc(ch)
                ' Worked example: Asc gives -12345, which becomes 53191; 53191 \ 256 = 207 and
                ' 53191 And 255 = 199, so the output is "CFC7".
                If charCode < 0 Then charCode = 65536 + charCode
                highByte = charCode \ 256
                lowByte = charCode And 255
                strReturn = strReturn & Hex(highByte) & Hex(lowByte)
            Else
                strReturn = strReturn & ch
            End If
        Next

        URLEncoding = strReturn
    End Function
End Class
