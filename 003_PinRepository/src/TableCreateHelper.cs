/*
 * Builds and runs schema statements for an entity type T from its reflected properties and
 * optional DataColumnAttribute settings. The static constructor copies the property list and table
 * name from TableCache<T>. DBType and DataBaseName are not set in this class, so DBType stays
 * SQLServer (value 0) and DataBaseName stays null until assigned. CreateTable emits one CREATE
 * TABLE statement. CheckTable compares the properties with the columns GetTableCols reads and
 * emits ALTER TABLE ... ADD for each property with no matching column. Both map types through the
 * two GetTypeName overloads.
 */
using Pin.WinForm;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;

namespace Pin.Repository
{
    public static class TableCreateHelper<T>
    {
        /// <summary>
        /// Shared per closed type T, so every caller working with the same entity type sees the
        /// same DBType and DataBaseName.
        /// </summary>
        public static PropertyInfo[] Propertys;
        /// <summary>
        /// 表名
        /// </summary>
        public static string TableName;
        /// <summary>
        /// 数据库类型
        /// </summary>
        public static DataBaseType DBType;
        /// <summary>
        /// 数据库名称
        /// </summary>
        public static string DataBaseName;
        static TableCreateHelper()
        {
            Propertys = TableCache<T>.Propertys;
            TableName = TableCache<T>.TableName;
        }
        /// <summary>
        /// 创建表
        /// </summary>
        public static void CreateTable(BzDbContext db)
        {
            // Each column name is wrapped in this quote; of the branches, only MySQL sets one, a
            // backtick.
            var quote = "";
            if (DBType == DataBaseType.SQLServer)
            {
                quote = "";
            }
            else if (DBType == DataBaseType.SQLite)
            {
                quote = "";
            }
            else if (DBType == DataBaseType.MySQL)
            {
                quote = "`";
            }
            StringBuilder sb = new StringBuilder();
            // The table name is appended without quoting, unlike the column names.
            sb.Append("Create Table " + TableName + "(");
            foreach (var pi in Propertys)
            {
                // Inherited attributes are not looked up, and only the first DataColumnAttribute
                // found is used.
                var attrs = pi.GetCustomAttributes(typeof(DataColumnAttribute), false);//特性                   
                sb.Append(quote + pi.Name + quote);
                sb.Append(" ");
                string ptype = "";
                // Unwraps nullable types so they map like their underlying type, e.g. int? gives
                // "Int32".
                if (pi.PropertyType.Name == "Nullable`1")
                {//可空类型
                    ptype = pi.PropertyType.GenericTypeArguments[0].Name;
                }
                else
                {
                    ptype = pi.PropertyType.Name;
                }
                // A property named Id with no attribute becomes an identity primary key. Example:
                // an int Id on SQLite yields "Id INTEGER PRIMARY KEY AUTOINCREMENT,"; on SQL
                // Server it yields "Id Int PRIMARY KEY IDENTITY(1,1),".
                if (pi.Name == "Id" && attrs.Count() == 0)
                {
                    Array.Resize(ref attrs, 1);
                    attrs[0] = new DataColumnAttribute() { Identity = true, PrimaryKey = true };
                }
                if (attrs.Count() != 0)
                {
                    DataColumnAttribute field = (DataColumnAttribute)attrs[0];
                    // UnKnow falls back to the CLR-type mapping, with the attribute's Length as
                    // the string length; any other FieldType is mapped directly from the
                    // attribute.
                    if (field.FieldType == DBCoreDataType.UnKnow)
                    {
                        sb.Append(GetTypeName(ptype, field.Length, DBType));
                    }
                    else
                    {
                        sb.Append(GetTypeName(field, DBType));
                    }

                    if (field.PrimaryKey)
                    {
                        sb.Append(" PRIMARY KEY");
                    }
                    if (field.Identity)
                    {
                        // Oracle and Npgsql get no auto-increment keyword.
                        if (DBType == DataBaseType.SQLServer)
                        {
                            sb.Append(" IDENTITY(1,1)");
                        }
                        else if (DBType == DataBaseType.SQLite)
                        {
                            sb.Append(" AUTOINCREMENT");
                        }
                        else if (DBType == DataBaseType.MySQL)
                        {
                            sb.Append(" auto_increment");
                        }
                    }
                    if (field.Describe != "")
                    {
                        if (DBType == DataBaseType.SQLServer)
                        {
                            sb.Append("");
                        }
                        else if (DBType == DataBaseType.SQLite)
                        {
                            sb.Append("");
                        }
                        else if (DBType == DataBaseType.MySQL)
                        {
                            // Single quotes are doubled so the description stays one SQL string,
                            // e.g. "user's name" becomes comment 'user''s name'.
                            sb.Append(" comment '" + field.Describe.Replace("'", "''") + "'");
                        }


                    }
                    sb.Append(",");
                    // MySQL index definitions are added as extra table elements after the column's
                    // comma, each with its own trailing comma. The index name is the prefix plus
                    // the property name, e.g. INDEX `index_Name`(`Name`).
                    if (field.Index && DBType == DataBaseType.MySQL)
                    {
                        if (field.IndexType == IndexTypeEnum.Normal)
                        {
                            sb.Append("INDEX `index_" + pi.Name + "`(`" + pi.Name + "`),");
                        }
                        else if (field.IndexType == IndexTypeEnum.FullText)
                        {
                            sb.Append("FULLTEXT INDEX `Fulltext_" + pi.Name + "`(`" + pi.Name + "`),");
                        }
                        else if (field.IndexType == IndexTypeEnum.Unique)
                        {
                            sb.Append("UNIQUE INDEX `Unique_" + pi.Name + "`(`" + pi.Name + "`),");
                        }
                    }


                }
                else
                {
                    // Properties without the attribute use a string length of 50, e.g. a string on
                    // MySQL becomes VarChar(50).
                    sb.Append(GetTypeName(ptype, 50, DBType));
                    sb.Append(",");
                }
            }
            // Drops the comma left by the last column or index clause before the closing
            // parenthesis.
            sb.Remove(sb.Length - 1, 1);
            sb.Append(")");
            var sql = sb.ToString();
            // The statement is logged before it is executed.
            BzLog.Debug(sql);
            db.ExecuteSql(sql);
        }
        /// <summary>
        /// 检查表是否存在
        /// </summary>
        /// <returns></returns>
        public static bool ExistTable(BzDbContext db)
        {
            // When the context is none of MySQL, SQL Server or SQLite, count stays 0 and the
            // result is false.
            int count = 0;
            if (db.Database.IsMySql())
            {
                // Filters on the DataBaseName field, so on MySQL the field has to hold the schema
                // name for this check to find the table.
                var sql = "SELECT count(*) FROM information_schema.TABLES WHERE table_name = '" + TableName + "' and table_schema ='" + DataBaseName + "'";
                count = Convert.ToInt32(db.ExecuteScalar(sql));
            }
            else if (db.Database.IsSqlServer())
            {
                var sql = "select count(*)  from  dbo.sysobjects obj where obj.xtype = 'U' AND obj.status >= 0 and obj.name ='" + TableName + "'";
                count = Convert.ToInt32(db.ExecuteScalar(sql));
            }
            else if (db.Database.IsSqlite())
            {
                // SQLite returns one row per column of an existing table and no rows for an
                // unknown one, so the row count serves as the existence test.
                var sql = "pragma table_info([" + TableName + "])";
                count = db.GetDataTable(sql).Rows.Count;
            }
            return count != 0;
        }
        /// <summary>
        /// 检查表是否存在
        /// </summary>
        /// <returns></returns>
        public static bool ExistTable(BzDbContext db, string _TableName)
        {
            int count = 0;
            if (db.Database.IsMySql())
            {
                var sql = "SELECT count(*) FROM information_schema.TABLES WHERE table_name = '" + _TableName + "' and table_schema ='" + GetMySqlDataBaseName(db) + "'";
                count = Convert.ToInt32(db.ExecuteScalar(sql));
            }
            else if (db.Database.IsSqlServer())
            {
                var sql = "select count(*)  from  dbo.sysobjects obj where obj.xtype = 'U' AND obj.status >= 0 and obj.name ='" + _TableName + "'";
                count = Convert.ToInt32(db.ExecuteScalar(sql));
            }
            else if (db.Database.IsSqlite())
            {
                var sql = "pragma table_info([" + _TableName + "])";
                count = db.GetDataTable(sql).Rows.Count;
            }
            return count != 0;
        }
        /// <summary>
        /// 从连接串里获取数据库名称
        /// </summary>
        /// <param name="db"></param>
        /// <returns></returns>
        public static string GetMySqlDataBaseName(BzDbContext db)
        {
            // Example: "Server=h;Database = shop_01;Uid=u" gives "shop_01". The key is matched
            // without regard to case and the name stops at the first character that is not a
            // letter, digit or underscore. With no match, an empty string is returned.
            Regex regex = new Regex(@"database(\s+)?=(\s+)?(?<DataBaseName>([a-zA-Z0-9_]+))", RegexOptions.IgnoreCase);
            Match match = regex.Match(db.Database.Connection.ConnectionString);

            if (match.Success)
            {
                return match.Groups["DataBaseName"].Value;
            }
            return string.Empty;
        }
        /// <summary>
        /// 获取表中已有的列
        /// </summary>
        /// <returns></returns>
        public static List<TableCol> GetTableCols(BzDbContext db)
        {
            var sql = "pragma table_info([" + TableName + "]);";
            DataTable dt = db.GetDataTable(sql);
            List<TableCol> cols = new List<TableCol>();            
            foreach (DataRow dr in dt.Rows)
            {
                TableCol col = new TableCol();
                col.ColName = dr["name"].ToString();                
                string dbtype = dr["type"].ToString().ToLower();//类型
                // Types are matched by substring without regard to case; any other type leaves
                // ParameterType and Length at their defaults.
                if (dbtype.Contains("integer"))
                {
                    col.ParameterType = DBCoreDataType.Int;
                }
                else if (dbtype.Contains("text"))
                {
                    col.ParameterType = DBCoreDataType.NVarChar;
                    // Reads the length from a declared type such as "text(100)", giving 100. A
                    // bare "text" with no parentheses keeps the default length.
                    var p1 = dbtype.IndexOf("(");//text的长度
                    // p2 is the offset of ")" from "(". For "text(100)": p1 = 4, ")" is at 8, so
                    // p2 = 4 and Substring(5, 3) gives "100".
                    var p2 = dbtype.IndexOf(")") - p1;
                    if (p1 >= 0)
                        col.Length = Convert.ToInt32(dbtype.Substring(p1 + 1, p2 - 1));
                }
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
        /// 检查表是否需要更新
        /// </summary>
        /// <returns></returns>
        public static bool CheckTable(BzDbContext db)
        {
            StringBuilder sb = new StringBuilder();
            var cols = GetTableCols(db);
            foreach (var pi in Propertys)//循环类的属性
            {
                // Property and column names are compared without regard to case.
                if(cols.Where(r => r.ColName.ToLower() == pi.Name.ToLower()).Count()==0)
                {
                    // Unlike CreateTable, an Id property without the attribute gets no key or
                    // identity here; it is mapped like any other column.
                    sb.Append("alter table " + TableName + " add " + pi.Name + " ");
                    var attrs = pi.GetCustomAttributes(typeof(DataColumnAttribute), false);//特性                   
                    string ptype = "";
                    if (pi.PropertyType.Name == "Nullable`1")
                    {//可空类型
                        ptype = pi.PropertyType.GenericTypeArguments[0].Name;
                    }
                    else
                    {
                        ptype = pi.PropertyType.Name;
                    }
                    if (attrs.Count() != 0)
                    {
                        DataColumnAttribute field = (DataColumnAttribute)attrs[0];
                        if (field.FieldType == DBCoreDataType.UnKnow)
                        {
                            sb.Append(GetTypeName(ptype, field.Length, DBType));
                        }
                        else
                        {
                            sb.Append(GetTypeName(field, DBType));
                        }
                        // On MySQL a comment is always appended, including "comment ''" when
                        // Describe is empty.
                        if (DBType == DataBaseType.MySQL)
                        {
                            sb.Append(" comment '" + field.Describe.Replace("'", "''") + "'");
                        }
                    }
                    else
                    {
                        sb.Append(GetTypeName(ptype, 50, DBType));
                    }
                    // Each ALTER statement ends with a semicolon, and all of them run in one
                    // ExecuteSql call.
                    sb.Append(";");
                }
            }
            var sql = sb.ToString();
            if (sql != "")
            {
                BzLog.Debug(sql);
                db.ExecuteSql(sql);
                return true;
            }
            else
            {
                return false;
            }
        }
        /// <summary>
        /// 根据类的成员变量名称获取数据库类型
        /// </summary>
        /// <param name="TypeName"></param>
        /// <param name="Length"></param>
        /// <param name="DBType"></param>
        /// <returns></returns>
        public static string GetTypeName(string TypeName, int Length, DataBaseType DBType)
        {
            switch (TypeName)
            {
                case "Int32":
                    if (DBType == DataBaseType.SQLite)
                    {
                        return "INTEGER";
                    }
                    else
                    {
                        return "Int";
                    }
                case "SByte":
                    if (DBType == DataBaseType.SQLite)
                    {
                        return "INTEGER";
                    }
                    else
                    {
                        return "Tinyint";
                    }
                case "Byte":
                    if (DBType == DataBaseType.SQLite)
                    {
                        return "INTEGER";
                    }
                    else
                    {
                        return "Tinyint";
                    }
                case "String":
                    if (DBType == DataBaseType.MySQL)
                    {
                        return "VarChar(" + Length + ")";
                    }
                    else if (DBType == DataBaseType.SQLite)
                    {
                        return "TEXT";
                    }
                    else
                    {
                        return "NVarChar(" + Length + ")";
                    }
                case "Int64":
                    if (DBType == DataBaseType.SQLite)
                    {
                        return "INTEGER";
                    }
                    else
                    {
                        return "BigInt";
                    }
                case "DateTime":
                    // SQLite has no date type in this mapping, so dates are stored as TEXT.
                    if (DBType == DataBaseType.SQLite)
                    {
                        return "TEXT";
                    }
                    else if (DBType == DataBaseType.SQLServer)
                    {
                        return "DateTime2(7)";
                    }
                    else
                    {
                        return "DateTime";
                    }
                case "Boolean":
                    // Every database except SQL Server gets "Boolean", e.g. on MySQL or SQLite.
                    if (DBType == DataBaseType.SQLServer)
                    {
                        return "Bit";
                    }
                    else
                    {
                        return "Boolean";
                    }
                default:
                    return TypeName;
            }
        }
        /// <summary>
        /// 模型类型
        /// </summary>
        /// <param name="DBType"></param>
        /// <returns></returns>
        public static string GetTypeName(DataColumnAttribute d, DataBaseType DBType)
        {
            switch (d.FieldType)
            {
                case DBCoreDataType.Date:
                    return "Date";                    
                case DBCoreDataType.TinyInt:
                    return "TinyInt";
                case DBCoreDataType.SmallInt:
                    return "SmallInt";
                case DBCoreDataType.Int:
                    return "Int";
                case DBCoreDataType.Money:
                    return "Money";
                case DBCoreDataType.DateTime:
                    return "DateTime";
                case DBCoreDataType.Decimal:
                    // Length is the precision and Scale the digits after the point, e.g. Length 18
                    // and Scale 2 give "Decimal(18,2)".
                    return "Decimal(" + d.Length + "," + d.Scale + ")";
                case DBCoreDataType.Bit:
                    return "Bit";
                case DBCoreDataType.BigInt:
                    return "BigInt";
                case DBCoreDataType.VarChar:
                    return "VarChar(" + d.Length + ")";
                case DBCoreDataType.Char:
                    return "Char(" + d.Length + ")";
                case DBCoreDataType.Text:
                    return "Text";
                case DBCoreDataType.NVarChar:
                    if (DBType == DataBaseType.MySQL)
                    {
                        return "VarChar(" + d.Length + ")";
                    }
                    else
                    {
                        return "NVarChar(" + d.Length + ")";
                    }
                default:
                    // Numeric, UnKnow and any value not declared in the enum end here and throw.
                    throw new HtmlException(HtmlExceptionCode.LogicalError, "类型不存在");
            }
        }
    }
}
