''' <summary>
''' The program's shared values (set by its start) and the message and null helpers the screens call.
''' </summary>
Public Module Module1
    Public StoreID As Integer
    Public UserID As Integer
    Public UserName As String = ""
    Public UpWebServerURL As String = ""
    Public DlWebServerURL As String = ""

    Private _conn As SqlConnection
    ''' <summary>
    ''' The shared main-database connection; while closed it follows WeltaTro.BzSQL.connectionString.
    ''' </summary>
    Public ReadOnly Property conn As SqlConnection
        Get
            If _conn Is Nothing Then _conn = New SqlConnection
            If _conn.State = ConnectionState.Closed AndAlso _conn.ConnectionString <> WeltaTro.BzSQL.connectionString Then
                _conn.ConnectionString = WeltaTro.BzSQL.connectionString
            End If
            Return _conn
        End Get
    End Property

    Public Sub ShowMsg(msg As String)
        BzMsg.ShowMsg(msg)
    End Sub

    Public Sub ShowErr(msg As String)
        BzMsg.ShowErr(msg)
    End Sub

    ''' <summary>True when the user answers Yes.</summary>
    Public Function ShowAsk(msg As String) As Boolean
        Return MessageBox.Show(msg, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

    ''' <summary>v, or d when v is Nothing or DBNull.</summary>
    Public Function CNull(v As Object, d As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return d
        Return v
    End Function

    ''' <summary>v, or d when v is Nothing, DBNull or not a number.</summary>
    Public Function CNull2(v As Object, d As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) OrElse Not IsNumeric(v) Then Return d
        Return v
    End Function

    ''' <summary>v, or d when v is Nothing, DBNull or empty text (ID and flag cells).</summary>
    Public Function CNull3(v As Object, d As Object) As Object
        If v Is Nothing OrElse IsDBNull(v) OrElse CStr(v) = "" Then Return d
        Return v
    End Function

    Private ReadOnly Rnd As New Random
    ''' <summary>A random text of letters and digits, of the given length.</summary>
    Public Function GenerateRandom(len As Integer) As String
        Const chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
        Dim s As New System.Text.StringBuilder
        For i As Integer = 1 To len
            s.Append(chars(Rnd.Next(chars.Length)))
        Next
        Return s.ToString
    End Function
End Module
