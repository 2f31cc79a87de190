/*
 * Starts the application in a fixed order. Settings from the exe's config file are first copied
 * into static fields, then the upgrade check runs, then the main window and the HTTP service that
 * opens screens in it are built, and finally the message loop runs. When the window closes, the
 * service is closed only if a port was configured.
 */
using System;
using System.Configuration;
using System.Windows.Forms;
using Bz_Common;
using IxdaFen.SystemConfig;
using Pin.WinForm;

namespace IxdaFen
{
    /// <summary>
    /// 程序入口：读配置，检查升级，启动本地HTTP服务，运行主窗口
    /// </summary>
    public static class Program
    {
        [STAThread]
        public static void Main()
        {
            Application.EnableVisualStyles();
            // an exception that escapes an event handler is shown and the program goes on, as on Windows (Mono ends it)
            Application.ThreadException += (s, e) => BzMsg.ShowMsg(e.Exception.Message);
            Configure();
            new AutoUpgrade().CheckVersion();
            MainForm main = new MainForm();
            // The window must exist first, because the service's handler opens screens through it.
            BzHttpService service = StartService(main);
            Application.Run(main);
            // A port of 0 counts as no running service, so Close is skipped.
            if (FrameConfig.ServicePort != 0)
                service.Close();
        }

        /// <summary>
        /// 把程序配置文件(IxdaFen.exe.config)中的设置交给各部分
        /// </summary>
        public static void Configure()
        {
            // Opening by the assembly's location reads the config beside that exe. A missing key
            // or connection string makes the lookups below throw NullReferenceException, and
            // non-numeric StoreID, UserID or ServicePort makes int.Parse throw, so startup stops
            // before any window appears.
            Configuration config = ConfigurationManager.OpenExeConfiguration(typeof(Program).Assembly.Location);
            KeyValueConfigurationCollection app = config.AppSettings.Settings;
            WeltaTro.BzSQL.connectionString = config.ConnectionStrings.ConnectionStrings["Main"].ConnectionString;
            BzLocal.localconnstr = config.ConnectionStrings.ConnectionStrings["Local"].ConnectionString;
            Module1.StoreID = int.Parse(app["StoreID"].Value);
            Module1.UserID = int.Parse(app["UserID"].Value);
            Module1.UserName = app["UserName"].Value;
            Module1.UpWebServerURL = app["UpWebServerURL"].Value;
            Module1.DlWebServerURL = app["DlWebServerURL"].Value;
            FrameConfig.ServicePort = int.Parse(app["ServicePort"].Value);
            FrameConfig.ShowTool = bool.Parse(app["ShowTool"].Value);
        }

        /// <summary>
        /// 启动本地HTTP服务：method 为界面名，在主窗口中打开该界面并返回其标题
        /// </summary>
        public static BzHttpService StartService(MainForm main)
        {
            BzHttpService service = new BzHttpService();
            // Service log messages are appended to log.txt by BzLog.Debug.
            service.LogEvent += BzLog.Debug;
            service.ResponseEvent += (method, msg) =>
            {
                Type screen = MainForm.ScreenType(method);
                // Invoke runs the form creation on the window's own thread and waits, returning
                // the opened screen's caption as the reply. An unknown name has already thrown in
                // ScreenType before this point.
                return main.Invoke(new Func<string>(() => main.OpenScreen(screen).Text));
            };
            service.Init();
            return service;
        }
    }
}
