/*
 * Shows modal message boxes with a single OK button: an information icon and caption for ShowMsg,
 * an error icon and caption for ShowErr.
 */
using System.Windows.Forms;

namespace Pin.WinForm
{
    /// <summary>
    /// 消息框
    /// </summary>
    public static class BzMsg
    {
        public static void ShowMsg(string msg)
        {
            MessageBox.Show(msg, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static void ShowErr(string msg)
        {
            MessageBox.Show(msg, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
