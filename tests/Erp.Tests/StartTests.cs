/*
 * Drives the program's startup as a user or a client would reach it. Each test configures the
 * program and shows a new MainForm, which Dispose closes again. The tests then open screens
 * through the menu, through an HTTP POST to the service and through a list screen's New button.
 * Every test checks the result through the main window's MDI children.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using System.Windows.Forms;
using Bz_Common;
using IxdaFen;
using Pin.WinForm;
using Xunit;

// The start as the program joins it: its configuration, its main window and its HTTP service.
[Collection("IxdaFen")]
public class StartTests : IDisposable
{
    readonly MainForm main;

    public StartTests()
    {
        Program.Configure();
        main = new MainForm();
        main.Show();
    }

    public void Dispose() => main.Close();

    [Fact]
    public void MenuEntryOpensItsScreenAsAnMdiChild()
    {
        // Takes the first top-level menu and finds the entry by its text.
        var entry = ((ToolStripMenuItem)main.MainMenuStrip.Items[0]).DropDownItems.Cast<ToolStripItem>().First(i => i.Text == "销售方案");
        entry.PerformClick();
        Assert.IsType<frmSalePlanList>(Assert.Single(main.MdiChildren));
    }

    [Fact]
    public void PostNamingAScreenOpensItAndAnswersItsTitle()
    {
        // Port 0 makes the OS pick a free loopback port, which is stopped again so the service can
        // bind it.
        var l = new TcpListener(IPAddress.Loopback, 0);
        l.Start();
        FrameConfig.ServicePort = ((IPEndPoint)l.LocalEndpoint).Port;
        l.Stop();
        BzHttpService service = Program.StartService(main);
        try
        {
            string Post(string method)
            {
                // The upload runs on a worker thread so that this thread can keep pumping messages
                // below. Blocking here would hold up the thread the service needs.
                Task<string> post = Task.Run(() => new WebClient { Encoding = System.Text.Encoding.UTF8 }
                    .UploadString($"http://127.0.0.1:{FrameConfig.ServicePort}/?method={method}", "{}"));
                while (!post.IsCompleted) Application.DoEvents(); // the screen opens on this (the UI) thread
                return post.Result;
            }
            string answer = Post("frmSalePlanList");
            var screen = Assert.IsType<frmSalePlanList>(Assert.Single(main.MdiChildren));
            // The JSON reply carries the opened screen's title in Data.
            Assert.Contains("\"Data\": \"" + screen.Text + "\"", answer);
            Assert.Contains("没有此界面：nosuch", Post("nosuch"));
        }
        finally
        {
            // Closing the service in finally frees the port even when an assertion fails.
            service.Close();
        }
    }

    [Fact]
    public void NewOnThePriceDifferenceListOpensTheEntryScreenInTheMainWindow()
    {
        var list = (frmMakeupList)main.OpenScreen(MainForm.ScreenType("frmMakeupList"));
        list.AddNew.PerformClick();
        // The entry screen must appear as a second MDI child of the same main window, next to the
        // list.
        var entry = Assert.IsType<frmMakeupSet>(main.MdiChildren.Single(f => f != list));
        Assert.Equal("采购补差-制单", entry.Text);
    }
}
