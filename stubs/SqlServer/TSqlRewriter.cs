// Stand-in for SQL Server: not the real product. Placeholder T-SQL rewriter (the real one comes from the sqldata branch).
namespace SqlServerStandIn
{
    public static class TSqlRewriter
    {
        public static string Rewrite(string sql) { return sql; }
    }
}
