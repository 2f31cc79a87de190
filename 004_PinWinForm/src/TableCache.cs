/*
 * Caches, for each type T, its public properties and its class name as the table name, both
 * computed once when the type is first used.
 */
using System.Reflection;

namespace Pin.WinForm
{
    /// <summary>
    /// 每个实体类型的属性与表名缓存
    /// </summary>
    public static class TableCache<T>
    {
        public static PropertyInfo[] Propertys = typeof(T).GetProperties();

        public static string TableName = typeof(T).Name;
    }
}
