/*
 * Declares shared enums for column types, database kinds, error codes and index kinds, plus a
 * per-entity cache of reflected properties and table name. TableCache<T> fills its two static
 * fields once per closed type T, and TableCreateHelper<T> copies both in its static constructor.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Infrastructure.Pluralization;
using System.Reflection;
using Pin.WinForm;

namespace Pin.Repository
{
    /// <summary>
    /// A FieldType of UnKnow makes the table helpers derive the SQL type from the property's CLR
    /// type instead.
    /// </summary>
    public enum DBCoreDataType
    {
        UnKnow = 0,
        Date = 40,
        TinyInt = 48,
        SmallInt = 52,
        Int = 56,
        Money = 60,
        DateTime = 61,
        Bit = 104,
        Decimal = 106,
        Numeric = 108,
        BigInt = 127,
        VarChar = 167,
        Char = 175,
        NVarChar = 231,
        Text = 111
    }
    public enum DataBaseType
    {
        SQLServer = 0,
        MySQL = 1,
        Oracle = 2,
        SQLite = 3,
        Npgsql = 4
    }
    public enum HtmlExceptionCode
    {
        UnAuthorized = 401,
        UnExpectedError = 500,
        LogicalError = 501
    }
    public enum IndexTypeEnum
    {
        /// <summary>
        /// 普通索引，不建议用在字符串上
        /// </summary>
        [Description("普通索引")]
        Normal = 0,
        /// <summary>
        /// 全文聚合索引，用于字符串聚合搜索
        /// </summary>
        [Description("全文聚合索引")]
        FullText = 1,
        [Description("唯一索引")]
        Unique = 2
    }
    /// <summary>
    /// 每个实体类型的属性与表名缓存；表名与 EF 映射的一致（[Table] 或复数化的类名）
    /// </summary>
    public static class TableCache<T>
    {
        public static PropertyInfo[] Propertys = typeof(T).GetProperties();

        /// <summary>
        /// Example: a class Order with no [Table] attribute maps to "Orders", while
        /// [Table("tb_order")] gives "tb_order".
        /// </summary>
        public static string TableName = typeof(T).GetCustomAttribute<TableAttribute>()?.Name
            ?? new EnglishPluralizationService().Pluralize(typeof(T).Name);
    }
}
