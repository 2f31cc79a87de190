/*
 * Posts a JSON string with WebClient and returns the reply body, using UTF-8 both ways.
 */
using System.Net;
using System.Text;

namespace Pin.WinForm
{
    /// <summary>
    /// HTTP 请求
    /// </summary>
    public static class HttpSend
    {
        /// <summary>POST 一段 JSON，返回应答正文</summary>
        public static string PostJSON(string url, string json)
        {
            using (var client = new WebClient { Encoding = Encoding.UTF8 })
            {
                client.Headers[HttpRequestHeader.ContentType] = "application/json;charset=UTF-8";
                // A non-success HTTP status makes UploadString throw WebException instead of
                // returning a body.
                return client.UploadString(url, "POST", json);
            }
        }
    }
}
