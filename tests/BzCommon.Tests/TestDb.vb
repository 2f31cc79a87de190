''' <summary>
''' What the program's start would set, for tests against the SQL Server stand-in (port 14330) and the
''' web stand-in (port 18080). Call Init in a test class's constructor.
''' </summary>
Public Module TestDb
    Public Const MainConn As String = "Data Source=127.0.0.1,14330;Initial Catalog=BzMain;User ID=sa;Password=sa"
    Public Const LocalConn As String = "Data Source=127.0.0.1,14330;Initial Catalog=BzLocal;User ID=sa;Password=sa"

    Public Sub Init()
        WeltaTro.BzSQL.connectionString = MainConn
        BzLocal.localconnstr = LocalConn
        Module1.StoreID = 1
        Module1.UserID = 1
        Module1.UserName = "管理员"
        Module1.UpWebServerURL = "http://127.0.0.1:18080/upload"
        Module1.DlWebServerURL = "http://127.0.0.1:18080/files/"
    End Sub
End Module
