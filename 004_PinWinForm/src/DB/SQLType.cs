using System;

namespace Pin.WinForm.DB
{
    /// <summary>
    /// 数据表类型枚举
    /// </summary>
    public enum DataBaseType
    {
        /// <summary>
        /// TableCreateHelper only branches on SQLServer, MySQL and SQLite; Oracle and Npgsql match
        /// no branch there and nothing is executed.
        /// </summary>
        SQLServer,
        MySQL,
        Oracle,
        SQLite,
        Npgsql
    }
    /// <summary>
    /// 索引类型
    /// </summary>
    public enum IndexTypeEnum
    {
        /// <summary>
        /// 普通索引
        /// </summary>
        Normal,
        /// <summary>
        /// FullText索引
        /// </summary>
        FullText,
        /// <summary>
        /// Unqiue索引
        /// </summary>
        Unique
    }
    /// <summary>
    /// 关于数据表字段类型枚举
    /// </summary>
    public enum DBCoreDataType
    {
        /// <summary>
        /// unknow类型
        /// </summary>
        UnKnow = 0,
        /// <summary>
        /// date类型
        /// </summary>
        Date = 40,
        /// <summary>
        /// tinyint类型
        /// </summary>
        TinyInt = 48,
        /// <summary>
        /// smallint类型
        /// </summary>
        SmallInt = 52,
        /// <summary>
        /// int类型
        /// </summary>
        Int = 56,
        /// <summary>
        /// money类型
        /// </summary>
        Money = 60,
        /// <summary>
        /// datetime类型
        /// </summary>
        DateTime = 61,
        /// <summary>
        /// bit类型
        /// </summary>
        Bit = 104,
        /// <summary>
        /// decimal类型
        /// </summary>
        Decimal = 106,
        /// <summary>
        /// numeric类型
        /// </summary>
        Numeric = 108,
        /// <summary>
        /// bigInt类型
        /// </summary>
        BigInt = 127,
        /// <summary>
        /// varchar类型
        /// </summary>
        VarChar = 167,
        /// <summary>
        /// char类型
        /// </summary>
        Char = 175,
        /// <summary>
        /// nvarchar类型
        /// </summary>
        NVarChar = 231,
        /// <summary>
        /// text类型
        /// </summary>
        Text = 111
    }
}
