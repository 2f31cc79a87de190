/*
 * An exception that carries an HtmlExceptionCode beside its message; the one-argument constructor
 * uses UnExpectedError.
 */
using System;

namespace Pin.Repository
{
    /// <summary>
    /// 带错误代码的异常
    /// </summary>
    public class HtmlException : Exception
    {
        public HtmlExceptionCode Code { get; }

        public HtmlException(string message) : this(HtmlExceptionCode.UnExpectedError, message) { }

        public HtmlException(HtmlExceptionCode code, string message) : base(message)
        {
            Code = code;
        }
    }
}
