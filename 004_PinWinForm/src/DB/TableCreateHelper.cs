/*
 * Creates a database table for type T, or adds the columns it lacks, from T's property list.
 * Create asks ExistTable whether the table is there, then either CreateTable writes one CREATE
 * TABLE statement or CheckTable compares the table's current columns (from GetTableCols) with the
 * properties and writes ALTER TABLE ADD statements for the missing ones. Both paths turn each
 * property into a SQL type through the GetTypeName overloads, guided by an optional
 * DataColumnAttribute. The property list and table name are read once from TableCache<T> and
 * shared by every method. Statements run only through BzSQLite; other database types reach
 * BzMsg.ShowErr instead.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;

namespace Pin.WinForm.DB
{
    /// <summary>
    /// Generic static class, so each closed type T gets its own copy of Propertys and TableName.
    /// </summary>
    public static class TableCreateHelper<T>
    {
        /// <summary>
        /// 类下所有属性
        /// </summary>
        public static PropertyInfo[] Propertys;

        /// <summary>
        /// 表名
        /// </summary>
        public static string TableName;

        /// <summary>
        /// 静态构造函数
        /// </summary>
        static TableCreateHelper()
        {
            // The static constructor runs once per T before any member is first used, so every
            // method can rely on both fields being set.
            Propertys = TableCache<T>.Propertys;//缓存属性类
            TableName = TableCache<T>.TableName;//缓存表参数类
        }

        /// <summary>
        /// 查询当前表格是否存在，不存在则新建，存在则补充缺失的列
        /// </summary>
        /// <param name="DBType"></param>
        /// <param name="connectionString"></param>
        public static void Create(DataBaseType DBType, string connectionString)
        {
            // Only the SQLite branch of ExistTable ever sets a count, so for other database types
            // this always takes the CreateTable path.
            if (ExistTable(DBType, connectionString))
            {
                CheckTable(DBType, connectionString);
            }
            else
            {
                CreateTable(DBType, connectionString);
            }
        }
        /// <summary>
        /// 创建表
        /// </summary>
        /// <param name="DBType"></param>
        /// <param name="connectionString"></param>
        public static void CreateTable(DataBaseType DBType, string connectionString)
        {
            // Column names are wrapped in backticks only for MySQL; the table name itself is never
            // wrapped.
            string quote = "";
            if (DBType == DataBaseType.SQLServer)
                quote = "";
            else if (DBType == DataBaseType.SQLite)
                quote = "";
            else if (DBType == DataBaseType.MySQL)
                quote = "`";
            StringBuilder sb = new StringBuilder();
            // Each column definition is followed by a comma, and the final comma is removed after
            // the loop.
            sb.Append("Create Table " + TableName + "(");

            foreach (PropertyInfo p in Propertys)
            {
                // Passing false reads only attributes declared directly on the property; if there
                // are several, only the first one is used.
                object[] attrs = p.GetCustomAttributes(typeof(DataColumnAttribute), false);
                sb.Append(quote + p.Name + quote);
                sb.Append(" ");
                string TypeName = "";
                // A Nullable<int> property yields "Int32", so a nullable property maps to the same
                // SQL type as its underlying type.
                if (p.PropertyType.Name == "Nullable`1")
                    TypeName = p.PropertyType.GenericTypeArguments[0].Name;
                else
                    TypeName = p.PropertyType.Name;
                // A property named exactly "Id" (the match is case-sensitive) with no attribute
                // gets a synthetic attribute marking it as primary key and identity.
                if (p.Name == "Id" && attrs.Count() == 0)//象征性的写id选项
                {
                    Array.Resize(ref attrs, 1);
                    attrs[0] = new DataColumnAttribute { PrimaryKey = true, Identity = true };
                }
                /*当数量大于0时为特性表类型*/
                if (attrs.Count() > 0)
                {
                    DataColumnAttribute atr = (DataColumnAttribute)attrs[0];
                    // UnKnow means the SQL type is derived from the CLR type name and the
                    // attribute's Length; any other value selects an explicit SQL type.
                    if (atr.FieldType == DBCoreDataType.UnKnow)//没配置的才这样配置
                    {
                        sb.Append(GetTypeName(TypeName, atr.Length, DBType));
                    }
                    else
                    {
                        sb.Append(GetTypeName(atr, DBType));
                    }
                    if (atr.PrimaryKey)//主键不能为null
                    {
                        sb.Append(" PRIMARY KEY");
                    }
                    // PRIMARY KEY is appended before the identity keyword, which gives the SQLite
                    // form "INTEGER PRIMARY KEY AUTOINCREMENT" for an Int32 key.
                    if (atr.Identity)//自增存储了
                    {
                        if (DBType == DataBaseType.SQLServer)
                            sb.Append(" IDENTITY(1,1)");
                        else if (DBType == DataBaseType.SQLite)
                            sb.Append(" AUTOINCREMENT");
                        else if (DBType == DataBaseType.MySQL)
                            sb.Append(" auto_increment");
                    }
                    // A description is emitted only for MySQL, as a comment clause in which single
                    // quotes are doubled.
                    if (atr.Describe != "")
                    {
                        if (DBType == DataBaseType.SQLServer)
                            sb.Append("");
                        else if (DBType == DataBaseType.SQLite)
                            sb.Append("");
                        else if (DBType == DataBaseType.MySQL)
                            sb.Append(" comment '" + atr.Describe.Replace("'", "''") + "'");
                    }
                    sb.Append(",");
                    // For MySQL, an index is declared as an extra comma-separated entry in the
                    // column list, named after the index type and the property, e.g. "INDEX
                    // `index_Name`(`Name`)".
                    if (atr.Index && DBType == DataBaseType.MySQL)
                    {
                        if (atr.IndexType == IndexTypeEnum.Normal)
                            sb.Append("INDEX `index_" + p.Name + "`(`" + p.Name + "`)" + ",");
                        else if (atr.IndexType == IndexTypeEnum.FullText)
                            sb.Append("FULLTEXT INDEX `Fulltext_" + p.Name + "`(`" + p.Name + "`)" + ",");
                        else if (atr.IndexType == IndexTypeEnum.Unique)
                            sb.Append("UNIQUE INDEX `Unique_" + p.Name + "`(`" + p.Name + "`)" + ",");
                    }
                }
                else
                {
                    // With no attribute the length defaults to 50, e.g. a string property becomes
                    // VarChar(50) on MySQL, NVarChar(50) on SQL Server and TEXT on SQLite.
                    sb.Append(GetTypeName(TypeName, 50, DBType));
                    sb.Append(",");
                }

            }
            sb.Remove(sb.Length - 1, 1);
            sb.Append(")");
            string sql = sb.ToString();
            // The full statement is logged before it is sent.
            BzLog.Debug(sql); //打印测试

            if (DBType == DataBaseType.SQLServer)
            {
                BzMsg.ShowErr("未实现SQLServer");
            }
            else if (DBType == DataBaseType.SQLite)
            {
                BzSQLite.ExecuteSql(sql, connectionString);
            }
            else if (DBType == DataBaseType.MySQL)
            {
                BzMsg.ShowErr("未实现MySQL");
            }
        }
        /// <summary>
        /// 查询指定的表是否存在
        /// </summary>
        /// <param name="DBType"></param>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static bool ExistTable(DataBaseType DBType, string connectionString)
        {
            // The count changes only in the SQLite branch, so every other database type returns
            // false.
            int count = 0;//默认没有
            if (DBType == DataBaseType.MySQL)
            {
                //查询当前表格所在的数据库，向上兼容多数据库使用
                string myDatabase = GetMySqlDataBaseName(connectionString);
                string select = "SELECT count(*) FROM information_schema.TABLES WHERE table_name = '" + TableName + "' and table_schema ='" + myDatabase + "'";

                BzMsg.ShowErr("未实现MySQL");
            }
            else if (DBType == DataBaseType.SQLServer)
            {

                string select = "select count(*)  from  dbo.sysobjects obj where obj.xtype = 'U' AND obj.status >= 0 and obj.name ='" + TableName + "'";
                BzMsg.ShowErr("未实现SQLServer");
            }
            else if (DBType == DataBaseType.SQLite)
            {
                count = BzSQLite.GetDataTable("pragma table_info([" + TableName + "])", connectionString).Rows.Count;
            }
            return count != 0;
        }
        /// <summary>
        /// 查询指定的表是否存在
        /// </summary>
        /// <param name="DBType"></param>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static bool ExistTable(DataBaseType DBType, string connectionString, string _TableName)
        {
            // Same test as the other overload, but for any table name rather than the one cached
            // for T.
            int count = 0;//默认没有
            if (DBType == DataBaseType.MySQL)
            {

                string myDatabase = GetMySqlDataBaseName(connectionString);
                string select = "SELECT count(*) FROM information_schema.TABLES WHERE table_name = '" + _TableName + "' and table_schema ='" + myDatabase + "'";

                BzMsg.ShowErr("未实现MySQL");
            }
            else if (DBType == DataBaseType.SQLServer)
            {
                string select = "select count(*)  from  dbo.sysobjects obj where obj.xtype = 'U' AND obj.status >= 0 and obj.name ='" + _TableName + "'";

                BzMsg.ShowErr("未实现SQLServer");
            }
            else if (DBType == DataBaseType.SQLite)
            {
                // Doubling "]" keeps a name that contains a bracket inside the [ ] quoting, and
                // null becomes an empty name.
                string safeName = (_TableName ?? "").Replace("]", "]]");
                count = BzSQLite.GetDataTable("pragma table_info([" + safeName + "])", connectionString).Rows.Count;
            }
            return count != 0;
        }
        /// <summary>
        /// 从连接字符串中获取数据库名
        /// </summary>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static string GetMySqlDataBaseName(string connectionString)
        {
            // Matches "database" in any case, with optional spaces around "=", and captures
            // letters, digits and underscores; e.g. "Server=h;Database = shop_1;" gives "shop_1",
            // and no match gives an empty string.
            Regex r = new Regex(@"database(\s+)?=(\s+)?(?<DataBaseName>([a-zA-Z0-9_]+))", RegexOptions.IgnoreCase);
            Match mc = r.Match(connectionString);
            if (mc.Success)
            {
                return mc.Groups["DataBaseName"].Value;
            }
            return string.Empty;
        }
        /// <summary>
        /// 获取旧有的列信息
        /// </summary>
        /// <returns></returns>
        public static List<TableCol> GetTableCols(DataBaseType DBType, string connectionString)
        {
            DataTable table;

            //获取数据表中(类)使用
            table = BzSQLite.GetDataTable("pragma table_info([" + TableName + "]);", connectionString);

            List<TableCol> cols = new List<TableCol>();
            foreach (DataRow dr in table.Rows)
            {
                TableCol col = new TableCol();
                col.ColName = dr["name"].ToString();//字段名称
                string coltype = dr["type"].ToString().ToLower();//字段类型
                // Lowered first, so the upper-case "INTEGER" or "TEXT" written by CreateTable
                // matches too.
                if (coltype.Contains("integer"))//名字的类型包含integer就把它当作int
                {
                    // Declared types that contain neither "integer" nor "text" leave ParameterType
                    // and Length at the TableCol defaults.
                    col.ParameterType = DBCoreDataType.Int;

                }
                else if (coltype.Contains("text"))//名字的类型包含短文本
                {
                    col.ParameterType = DBCoreDataType.NVarChar;
                    // For a type such as "text(20)", s is 4 and n is 3, so Substring(5, 2) yields
                    // "20"; a type without parentheses (s = -1) keeps the default length.
                    int s = coltype.IndexOf("(");
                    int n = coltype.IndexOf(")") - s;
                    if (s >= 0)
                        col.Length = Convert.ToInt32(coltype.Substring(s + 1, n - 1));
                }

                // SQLite reports pk as 0 for non-key columns and as the 1-based position within
                // the primary key otherwise, so only the first column of a composite key is
                // flagged. Identity is always false here.
                if (Convert.ToInt32(dr["pk"]) == 1)
                {
                    col.PrimaryKey = true;
                    col.Identity = false;
                }
                else
                {
                    col.PrimaryKey = false;
                    col.Identity = false;
                }
                cols.Add(col);
            }
            return cols;
        }
        /// <summary>
        /// 检查表格并补充缺失的列
        /// </summary>
        /// <param name="DBType"></param>
        /// <param name="connectionString"></param>
        /// <returns></returns>
        public static bool CheckTable(DataBaseType DBType, string connectionString)
        {
            // Statements for all missing columns are joined with semicolons and sent in a single
            // ExecuteSql call.
            StringBuilder sb = new StringBuilder();
            //返回列
            List<TableCol> cols = GetTableCols(DBType, connectionString);
            foreach (PropertyInfo p in Propertys)
            {
                //老列匹配指定属性列
                if (cols.Where(l => l.ColName.ToLower() == p.Name.ToLower()).Count() == 0)
                {
                    sb.Append("alter table " + TableName + " add " + p.Name + " ");
                    // Unlike CreateTable, a column added here gets no Id default, PRIMARY KEY,
                    // identity or index, only a type and, for MySQL, a comment.
                    object[] attrs = p.GetCustomAttributes(typeof(DataColumnAttribute), false);
                    string TypeName = "";
                    if (p.PropertyType.Name == "Nullable`1")
                        TypeName = p.PropertyType.GenericTypeArguments[0].Name;
                    else
                        TypeName = p.PropertyType.Name;
                    if (attrs.Count() > 0)
                    {
                        DataColumnAttribute atr = (DataColumnAttribute)attrs[0];
                        if (atr.FieldType == DBCoreDataType.UnKnow)//没配置的才这样配置
                        {
                            sb.Append(GetTypeName(TypeName, atr.Length, DBType));
                        }
                        else
                        {
                            sb.Append(GetTypeName(atr, DBType));
                        }
                        if (DBType == DataBaseType.MySQL)
                        {
                            // For MySQL the comment clause is appended even when Describe is
                            // empty.
                            sb.Append(" comment '" + atr.Describe.Replace("'", "''") + "'");
                        }
                    }
                    else
                    {
                        sb.Append(GetTypeName(TypeName, 50, DBType));
                    }
                    sb.Append(";");
                }
            }
            string sql = sb.ToString();
            // An empty string means every property already has a column, so nothing runs and false
            // is returned; true means statements were built.
            if (sql != "")
            {
                BzLog.Debug(sql); //打印测试
                if (DBType == DataBaseType.SQLServer)
                {
                    BzMsg.ShowErr("未实现SQLServer");
                }
                else if (DBType == DataBaseType.SQLite)
                {
                    BzSQLite.ExecuteSql(sql, connectionString);
                }
                else if (DBType == DataBaseType.MySQL)
                {
                    BzMsg.ShowErr("未实现MySQL");
                }
                return true;
            }
            else
            {
                return false;
            }
        }
        /// <summary>
        /// 返回类型名称
        /// </summary>
        /// <param name="TypeName"></param>
        /// <param name="Length"></param>
        /// <returns></returns>
        public static string GetTypeName(string TypeName, int Length, DataBaseType DBType)
        {
            // On SQLite every integer type becomes INTEGER, and strings and DateTime become TEXT,
            // which are the two families GetTableCols recognises. Length affects only strings on
            // MySQL and SQL Server. A name not listed, such as "Double", is returned unchanged,
            // and Boolean stays "Boolean" everywhere except SQL Server.
            switch (TypeName)
            {
                case "Int32": if (DBType == DataBaseType.SQLite) return "INTEGER"; else return "Int";
                case "SByte": if (DBType == DataBaseType.SQLite) return "INTEGER"; else return "Tinyint";
                case "Byte": if (DBType == DataBaseType.SQLite) return "INTEGER"; else return "Tinyint";
                case "String":
                    if (DBType == DataBaseType.MySQL) return "VarChar(" + Length.ToString() + ")";
                    else if (DBType == DataBaseType.SQLite) return "TEXT";
                    else return "NVarChar(" + Length.ToString() + ")";
                case "Int64": if (DBType == DataBaseType.SQLite) return "INTEGER"; else return "BigInt";
                case "DateTime": if (DBType == DataBaseType.SQLite) return "TEXT"; else if (DBType == DataBaseType.SQLServer) return "DateTime2(7)"; else return "DateTime";
                case "Boolean": if (DBType == DataBaseType.SQLServer) return "Bit"; else return "Boolean";
                default: return TypeName;
            }
        }
        //返回类型名称，重载方法
        public static string GetTypeName(DataColumnAttribute d, DataBaseType DBType)
        {
            // An explicit FieldType gives the same type on every database except NVarChar, which
            // becomes VarChar on MySQL. Decimal uses Length as precision and Scale as scale, e.g.
            // Length 18 with Scale 2 gives "Decimal(18,2)". Numeric and UnKnow have no case and
            // throw HtmlException with LogicalError.
            switch (d.FieldType)
            {
                case DBCoreDataType.Date: return "Date";
                case DBCoreDataType.TinyInt: return "TinyInt";
                case DBCoreDataType.SmallInt: return "SmallInt";
                case DBCoreDataType.Int: return "Int";
                case DBCoreDataType.Money: return "Money";
                case DBCoreDataType.DateTime: return "DateTime";
                case DBCoreDataType.Decimal: return "Decimal(" + d.Length.ToString() + "," + d.Scale.ToString() + ")";
                case DBCoreDataType.Bit: return "Bit";
                case DBCoreDataType.BigInt: return "BigInt";
                case DBCoreDataType.VarChar: return "VarChar(" + d.Length.ToString() + ")";
                case DBCoreDataType.Char: return "Char(" + d.Length.ToString() + ")";
                case DBCoreDataType.Text: return "Text";
                case DBCoreDataType.NVarChar:
                    if (DBType == DataBaseType.MySQL) return "VarChar(" + d.Length.ToString() + ")";
                    else return "NVarChar(" + d.Length.ToString() + ")";
                default: throw new HtmlException(HtmlExceptionCode.LogicalError, "类型不存在", null);
            }
        }

    }
}
