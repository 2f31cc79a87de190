/*
 * Small JSON helpers over Json.NET: adding a property to a JObject, and reading or writing a whole
 * file as one JObject in UTF-8.
 */
using System.IO;
using System.Text;
using Newtonsoft.Json.Linq;

namespace Pin.WinForm
{
    /// <summary>
    /// JSON 帮助：JObject 的属性添加与 JSON 文件读写
    /// </summary>
    public static class BzJObject
    {
        /// <summary>添加属性并返回同一对象，便于连写</summary>
        public static JObject AddJProperty(JObject jObject, string name, object value)
        {
            // A null value is stored as a JSON null. JObject.Add throws if the name is already
            // present.
            jObject.Add(name, value == null ? JValue.CreateNull() : JToken.FromObject(value));
            return jObject;
        }
    }

    public static class BzJson
    {
        public static JObject ReadJson(string path)
        {
            return JObject.Parse(File.ReadAllText(path, Encoding.UTF8));
        }

        public static void WriteJson(string path, JObject jObject)
        {
            // The file is written without a byte-order mark; ReadJson reads files with or without
            // one.
            File.WriteAllText(path, jObject.ToString(), new UTF8Encoding(false));
        }
    }
}
