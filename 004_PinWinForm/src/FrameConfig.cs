namespace Pin.WinForm
{
    /// <summary>
    /// 框架配置：由程序启动时设置
    /// </summary>
    public static class FrameConfig
    {
        /// <summary>本地 HTTP 服务端口，0 为不启动</summary>
        public static int ServicePort;

        /// <summary>工具模式：为 true 时不检查升级</summary>
        public static bool ShowTool;
    }
}
