using System.Data.Entity;
namespace Pin.Repository
{
    /// <summary>
    /// 扩展EF.DbContext.Database 属性，识别数据库类型
    /// </summary>
    public static class DatabaseExtension
    {
        /// <summary>
        /// 是否为MySql数据库
        /// </summary>
        /// <param name="db"></param>
        /// <returns></returns>
        public static bool IsMySql(this Database db) {
            // Database type is fixed here: every method returns a constant, and only IsSqlite is
            // true, so every branch on these checks takes the SQLite path.
            return false;
        }

        /// <summary>
        /// 是否为SQL Server数据库
        /// </summary>
        /// <param name="db"></param>
        /// <returns></returns>
        public static bool IsSqlServer(this Database db) {
            return false;
        }

        /// <summary>
        /// 是否为PostgreSQL数据库
        /// </summary>
        /// <param name="db"></param>
        /// <returns></returns>
        public static bool IsNpgsql(this Database db) {
            return false;
        }

        /// <summary>
        /// 是否为SQLite数据库
        /// </summary>
        /// <param name="db"></param>
        /// <returns></returns>
        public static bool IsSqlite(this Database db) {
            return true;
        }
    }
}
