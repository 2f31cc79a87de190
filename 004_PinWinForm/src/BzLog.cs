/*
 * Appends timestamped lines to log.txt in the application's base folder, one line per call.
 */
using System;
using System.IO;

namespace Pin.WinForm
{
    /// <summary>
    /// 日志：追加到程序目录下的 log.txt
    /// </summary>
    public static class BzLog
    {
        private static readonly object locker = new object();

        public static void Debug(string msg)
        {
            // The lock keeps concurrent callers in this process from appending to the file at the
            // same moment.
            lock (locker)
            {
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt"),
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") + msg + Environment.NewLine);
            }
        }
    }
}
