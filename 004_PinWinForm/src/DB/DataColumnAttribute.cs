using System;

namespace Pin.WinForm.DB
{
    /// <summary>
    /// 数据库字段属性
    /// </summary>
    public class DataColumnAttribute : Attribute
    {
        /// <summary>
        /// 数据类型
        /// </summary>
        public DBCoreDataType FieldType { get; set; }

        /// <summary>
        /// 长度 , 默认50
        /// </summary>
        public int Length { get; set; } = 50;

        /// <summary>
        /// 是否主键
        /// </summary>
        public bool PrimaryKey { get; set; }

        /// <summary>
        /// 小数点精度
        /// </summary>
        public int Scale { get; set; }

        /// <summary>
        /// 注释
        /// </summary>
        public string Describe { get; set; } = "";

        /// <summary>
        /// 是否自动增长(只对Int类型有效)
        /// </summary>
        public bool Identity { get; set; }

        /// <summary>
        /// 是否创建索引
        /// </summary>
        public bool Index { get; set; }

        /// <summary>
        /// 索引类型
        /// </summary>
        public IndexTypeEnum IndexType { get; set; }
    }
}
