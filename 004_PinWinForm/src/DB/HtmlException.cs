/*
 * An exception that carries an HtmlExceptionCode and wraps the exception that caused it.
 */
using System;

namespace Pin.WinForm.DB
{
    /// <summary>
    /// 带错误代码的异常
    /// </summary>
    public class HtmlException : Exception
    {
        public HtmlExceptionCode Code { get; }

        public HtmlException(HtmlExceptionCode code, string message, Exception inner)
            : base(message, inner)
        {
            Code = code;
        }
    }
}
