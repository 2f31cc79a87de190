/*
 * Extracts a whole zip file into a folder with SharpZipLib's FastZip, using the given password for
 * encrypted entries.
 */
using ICSharpCode.SharpZipLib.Zip;

namespace Pin.WinForm
{
    /// <summary>
    /// 压缩包帮助（SharpZipLib）
    /// </summary>
    public static class SharpZipLibHelper
    {
        /// <summary>把压缩包的全部条目（含子目录）解压到目标目录，覆盖已有文件</summary>
        public static void ExtractZipFile(string zipFile, string targetDir, string password)
        {
            new FastZip { Password = password }.ExtractZip(zipFile, targetDir, null);
        }
    }
}
