namespace Pin.Repository
{
    /// <summary>
    /// Sql参数
    /// </summary>
    public class DBCoreParameter
    {
        /// <summary>
        /// 参数名称
        /// </summary>
        public string ParameterName { get; set; }
        /// <summary>
        /// 参数类型
        /// </summary>
        public DBCoreDataType ParameterType { get; set; }
        /// <summary>
        /// 参数长度
        /// </summary>
        public int Length { get; set; }
        /// <summary>
        /// 参数小数点保留位数
        /// </summary>
        public int Scale { get; set; }

        /// <summary>
        /// 参数值
        /// </summary>
        public object Value { get; set; }
    }
}
