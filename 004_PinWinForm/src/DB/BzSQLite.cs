/*
 * Runs SQL against SQLite through Mono.Data.Sqlite, opening a new connection for each call and
 * disposing it when the call ends, so no connection is shared between calls.
 */
using System.Data;
using Mono.Data.Sqlite;

namespace Pin.WinForm.DB
{
    /// <summary>
    /// SQLite 数据库操作
    /// </summary>
    public static class BzSQLite
    {
        /// <summary>
        /// 执行SQL语句(可多条)，返回影响的行数
        /// </summary>
        public static int ExecuteSql(string sql, string connectionString)
        {
            using (SqliteConnection conn = new SqliteConnection(connectionString))
            using (SqliteCommand cmd = new SqliteCommand(sql, conn))
            {
                conn.Open();
                return cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// 查询，返回DataTable
        /// </summary>
        public static DataTable GetDataTable(string sql, string connectionString)
        {
            DataTable table = new DataTable();
            using (SqliteDataAdapter da = new SqliteDataAdapter(sql, connectionString))
            {
                // Fill opens and closes the adapter's connection itself, so no explicit Open is
                // needed here.
                da.Fill(table);
            }
            return table;
        }
    }
}
