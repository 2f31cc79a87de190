namespace Pin.WinForm
{
    /// <summary>
    /// 系统类型异常
    /// </summary>
    public enum BzExceptionCode : int
    {
        /// <summary>
        /// 401 - 当前请求需要用户验证
        /// </summary>
        UnAuthorized = 401,
        /// <summary>
        /// 500 - 服务器发生不可预期的错误
        /// </summary>
        UnExpectedError = 500,
        /// <summary>
        /// 501 - 服务器发生逻辑错误 LogicalError
        /// </summary>
        LogicalError = 501
    }
}
