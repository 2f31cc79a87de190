/*
 * Builds provider-neutral parameters and turns them into SQLite ones. GetParameter packs a name,
 * value and DBCoreDataType. GetSqliteParameter maps each of these to an SQLiteParameter, replacing
 * null values with DBNull and setting DbType only for the types ToDbType knows.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Linq;

namespace Pin.Repository
{
    /// <summary>
    /// 参数生成与转换
    /// </summary>
    public static class BzDBCore
    {
        public static DBCoreParameter GetParameter(string name, object value, DBCoreDataType type)
        {
            return new DBCoreParameter() { ParameterName = name, Value = value, ParameterType = type };
        }

        public static List<DbParameter> GetSqliteParameter(DBCoreParameter[] parameters)
        {
            return parameters.Select(p =>
            {
                // A null Value becomes DBNull.Value, which ADO.NET needs in order to send SQL
                // NULL.
                SQLiteParameter sp = new SQLiteParameter(p.ParameterName, p.Value ?? DBNull.Value);
                DbType? dbType = ToDbType(p.ParameterType);
                if (dbType != null) sp.DbType = dbType.Value;
                return (DbParameter)sp;
            }).ToList();
        }

        /// <summary>
        /// Any value not listed gives null, and the parameter's DbType is then left to be inferred
        /// from its value.
        /// </summary>
        private static DbType? ToDbType(DBCoreDataType type) => type switch
        {
            DBCoreDataType.TinyInt => DbType.Byte,
            DBCoreDataType.SmallInt => DbType.Int16,
            DBCoreDataType.Int => DbType.Int32,
            DBCoreDataType.BigInt => DbType.Int64,
            DBCoreDataType.Bit => DbType.Boolean,
            DBCoreDataType.Money or DBCoreDataType.Decimal or DBCoreDataType.Numeric => DbType.Decimal,
            DBCoreDataType.Date or DBCoreDataType.DateTime => DbType.DateTime,
            DBCoreDataType.VarChar or DBCoreDataType.Char or DBCoreDataType.NVarChar or DBCoreDataType.Text => DbType.String,
            _ => null
        };
    }
}
