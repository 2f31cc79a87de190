/*
 * Maps DataTable rows to a list of T. For a primitive or decimal T, each row's first column
 * becomes one item. Otherwise each writable property whose name matches a column is set from that
 * column, with DBNull and type mismatches handled in ChangeType.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;

namespace Pin.Repository
{
    /// <summary>
    /// DataTable 转实体集合：列按名称对应到属性
    /// </summary>
    public static class ModelConvetor
    {
        public static List<T> ConvertToModel<T>(DataTable dt) where T : new()
        {
            List<T> list = new List<T>();
            // Properties are matched once per table. DataColumnCollection.Contains ignores case,
            // so a column "name" fills Name.
            var props = typeof(T).GetProperties().Where(p => p.CanWrite && dt.Columns.Contains(p.Name)).ToArray();
            bool scalar = typeof(T).IsPrimitive || typeof(T) == typeof(decimal);
            foreach (DataRow dr in dt.Rows)
            {
                if (scalar)
                {
                    list.Add((T)ChangeType(dr[0], typeof(T)));
                    continue;
                }
                T model = new T();
                foreach (var p in props)
                {
                    p.SetValue(model, ChangeType(dr[p.Name], p.PropertyType));
                }
                list.Add(model);
            }
            return list;
        }

        private static object ChangeType(object value, Type type)
        {
            Type inner = Nullable.GetUnderlyingType(type);
            if (value == null || value == DBNull.Value)
            {
                // NULL gives the default of a non-nullable value type (0 for int) and null for
                // everything else.
                return inner == null && type.IsValueType ? Activator.CreateInstance(type) : null;
            }
            type = inner ?? type;
            // Values already of the target type pass through unchanged; others go through Convert
            // with the invariant culture, for example a long 5 into an int property, or "1.5" into
            // decimal 1.5.
            return type.IsInstanceOfType(value) ? value : Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }
    }
}
