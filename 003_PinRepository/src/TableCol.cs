/*
 * Describes one existing table column: its name, data type and length, and whether it is a primary
 * key or an identity column.
 */
namespace Pin.Repository
{
    /// <summary>
    /// 数据表中已有的列
    /// </summary>
    public class TableCol
    {
        public string ColName { get; set; }
        public DBCoreDataType ParameterType { get; set; }
        public int Length { get; set; }
        public bool PrimaryKey { get; set; }
        public bool Identity { get; set; }
    }
}
