/*
 * Runs table setup once per entity type for the program's lifetime. Create returns at once when
 * the type's static flag is set or the database is PostgreSQL; otherwise it sets the database type
 * on TableCreateHelper<T>, plus the database name for MySQL. It then checks an existing table or
 * creates a missing one, and marks the type done.
 */
using System.Data.Entity;

namespace Pin.Repository
{
    /// <summary>
    /// 动态创建的表
    /// 单例
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public static class DbContextTable<T> 
    {
        /// <summary>
        /// A static field in a generic class, so each T has its own flag.
        /// </summary>
        public static bool IsInit;
        static DbContextTable() { }
        
        public static void Create(BzDbContext db)
        {
            if(IsInit)
            {
                return;
            }
            if (db.Database.IsNpgsql())
            {
                return;
            }
            if (db.Database.IsMySql())
            {
                TableCreateHelper<T>.DBType = DataBaseType.MySQL;
                TableCreateHelper<T>.DataBaseName = db.GetDataBaseName();
            }
            else if (db.Database.IsSqlite())
            {
                TableCreateHelper<T>.DBType = DataBaseType.SQLite;
            }
            else if (db.Database.IsSqlServer())
            {
                TableCreateHelper<T>.DBType = DataBaseType.SQLServer;
            }
            if (TableCreateHelper<T>.ExistTable(db))
            {
                TableCreateHelper<T>.CheckTable(db);
            }
            else
            {
                TableCreateHelper<T>.CreateTable(db);
            }
            // Set only after the table work succeeds, so if it throws, the next Create retries;
            // the PostgreSQL return leaves the flag unset.
            IsInit = true;
        }
    }
}
