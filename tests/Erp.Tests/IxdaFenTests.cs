using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Diagnostics;
using ICSharpCode.SharpZipLib.Zip;
using IxdaFen;
using IxdaFen.SystemConfig;
using Newtonsoft.Json.Linq;
using Pin.WinForm;
using Xunit;

[CollectionDefinition("IxdaFen", DisableParallelization = true)]
public class IxdaFenCollection { }

// 002's local HTTP service on a free loopback port.
[Collection("IxdaFen")]
public class BzHttpServiceTests : IDisposable
{
    readonly BzHttpService service = new BzHttpService();
    readonly List<string> log = new List<string>();
    readonly int port;

    public BzHttpServiceTests()
    {
        var l = new TcpListener(IPAddress.Loopback, 0);
        l.Start();
        port = ((IPEndPoint)l.LocalEndpoint).Port;
        l.Stop();
        FrameConfig.ServicePort = port;
        service.LogEvent += log.Add;
        service.ResponseEvent += (method, msg) => method == "fail" ? throw new InvalidOperationException("failed: " + msg) : (object)new { Method = method, Body = msg };
        service.Init();
    }

    public void Dispose()
    {
        service.Close();
        FrameConfig.ServicePort = 0;
    }

    JObject Send(string verb, string query, string body = null, string origin = null)
    {
        var req = (HttpWebRequest)WebRequest.Create($"http://127.0.0.1:{port}/{query}");
        req.Method = verb;
        if (origin != null) req.Headers["Origin"] = origin;
        if (body != null)
            using (var s = req.GetRequestStream()) { var b = Encoding.UTF8.GetBytes(body); s.Write(b, 0, b.Length); }
        using (var resp = req.GetResponse())
        using (var r = new StreamReader(resp.GetResponseStream()))
            return JObject.Parse(r.ReadToEnd());
    }

    [Fact]
    public void PostAnswersWhatTheHandlerReturned()
    {
        var j = Send("POST", "?method=frmSalePlanList", "{\"a\":\"中文\"}");
        Assert.Equal(0, (int)j["Status"]);
        Assert.Equal("frmSalePlanList", (string)j["Data"]["Method"]);
        Assert.Equal("{\"a\":\"中文\"}", (string)j["Data"]["Body"]);
        Assert.Equal("", (string)j["ErrorMessage"]);
        Assert.Contains(log, m => m.EndsWith($"http://127.0.0.1:{port}/"));
    }

    [Fact]
    public void APageOfThisMachineIsAnsweredAndOneOfAnotherSiteIsRefused()
    {
        Assert.Equal(0, (int)Send("POST", "?method=x", "{}", "http://localhost:8080")["Status"]);
        var ex = Assert.Throws<WebException>(() => Send("POST", "?method=x", "{}", "http://example.com"));
        Assert.Equal(HttpStatusCode.Forbidden, ((HttpWebResponse)ex.Response).StatusCode);
    }

    [Fact]
    public void OptionsAnswersStatus0() => Assert.Equal(0, (int)Send("OPTIONS", "?method=x")["Status"]);

    [Fact]
    public void OtherVerbAnswersStatus500WithItsMessage()
    {
        var j = Send("GET", "?method=x");
        Assert.Equal(500, (int)j["Status"]);
        Assert.Equal("不是post请求或者传过来的数据为空", (string)j["Data"]);
    }

    [Fact]
    public void ThrowingHandlerAnswersStatus500WithTheExceptionMessage()
    {
        var j = Send("POST", "?method=fail", "x");
        Assert.Equal(500, (int)j["Status"]);
        Assert.Equal("failed: x", (string)j["ErrorMessage"]);
    }
}

// AutoUpgrade.CheckVersion against the web stand-in (stubs/WebServer) on 127.0.0.1:18080, run by tests/IxdaFenHost in a
// fresh copy of the test output folder as built (its Application.StartupPath), with stubs/HFUpgrade beside it.
[Collection("IxdaFen")]
public class AutoUpgradeTests : IDisposable
{
    const string Web = "http://127.0.0.1:18080/", AppCode = "IxdaFenTest";
    static readonly string Built = AppDomain.CurrentDomain.BaseDirectory;
    readonly string tmp = Path.Combine(Path.GetTempPath(), "ixdafen-" + Guid.NewGuid().ToString("N"));
    string P(string name) => Path.Combine(tmp, "app", name);

    public AutoUpgradeTests()
    {
        // the program's files and its page/ folder, as the build left them
        Directory.CreateDirectory(P(""));
        foreach (var f in Directory.GetFiles(Built).Where(f => !f.EndsWith(".log") && !f.EndsWith("WebConfig.json")))
            File.Copy(f, P(Path.GetFileName(f)));
        string page = Path.Combine(Built, "page");
        if (Directory.Exists(page))
            foreach (var f in Directory.GetFiles(page, "*", SearchOption.AllDirectories))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(P("page" + f.Substring(page.Length))));
                File.Copy(f, P("page" + f.Substring(page.Length)));
            }
        Config(Web + "upgrade");
    }

    public void Dispose()
    {
        Directory.Delete(tmp, true);
    }

    void Config(string url) => File.WriteAllText(P("UpgradeConfig.xml"), $"<root><AppCode>{AppCode}</AppCode><UpgradeUrl>{url}</UpgradeUrl></root>");

    void CheckVersion(string args = "")
    {
        using (var p = Process.Start(new ProcessStartInfo(P("IxdaFenHost.exe"), args) { UseShellExecute = false }))
            if (!p.WaitForExit(60000)) { p.Kill(); Assert.Fail("CheckVersion did not return (a message box?)"); }
    }

    void Upload(string name, string path)
    {
        using (var c = new WebClient()) c.UploadFile(Web + "upload?filename=" + name, "POST", path);
    }

    // the tester's data file of the stand-in: this app's version, and a web package when webId > 0
    void ServerVersion(string version, int webId = 0)
    {
        var v = new JObject { ["AppFileName"] = "IxdaFen.exe", ["UpgradeZipName"] = $"IxdaFen_{version}.zip", ["Version"] = version };
        if (webId > 0) v["WebVersion"] = new JObject { ["Id"] = webId, ["AppWebId"] = webId, ["OssPath"] = $"web{webId}.zip" };
        File.WriteAllText(Path.Combine(tmp, "upgrade.json"), new JObject { [AppCode] = v }.ToString());
        Upload("upgrade.json", Path.Combine(tmp, "upgrade.json"));
    }

    [Fact]
    public void StartsHFUpgradeWhenTheServerVersionIsNewerAndNotWhenEqual()
    {
        Assert.Equal("1.0.0.0", typeof(AutoUpgrade).Assembly.GetName().Version.ToString());
        ServerVersion("1.0.0.0");
        CheckVersion();
        // a web package offered with the newer version is left to the upgrader
        string pkg = Path.Combine(tmp, "pkg");
        Directory.CreateDirectory(pkg);
        File.WriteAllText(Path.Combine(pkg, "remove.log"), "*");
        new FastZip { Password = "<zip-password>" }.CreateZip(Path.Combine(tmp, "web5.zip"), pkg, true, null);
        Upload("web5.zip", Path.Combine(tmp, "web5.zip"));
        ServerVersion("1.0.0.1", 5);
        CheckVersion();
        for (int i = 0; i < 100 && !(File.Exists(P("HFUpgrade.log")) && File.ReadAllLines(P("HFUpgrade.log")).Length > 0); i++) Thread.Sleep(100);
        Assert.Equal(new[] { $"IxdaFen.exe IxdaFen_1.0.0.1.zip {Web}files/" }, File.ReadAllLines(P("HFUpgrade.log")));
        Assert.True(File.Exists(P("page/index.html")));
        Assert.Equal(0, (int)JObject.Parse(File.ReadAllText(P("WebConfig.json")))["AppWebId"]);
    }

    [Theory]
    [InlineData("\\old.html", true)]
    [InlineData("*", false)]
    public void WebPackageAppliesItsRemoveLogAndRecordsItsAppWebId(string removeLog, bool keepStays)
    {
        Directory.CreateDirectory(P("page/css"));
        foreach (var f in new[] { "old.html", "keep.html", "css/a.css" }) File.WriteAllText(P("page/" + f), "was");
        string pkg = Path.Combine(tmp, "pkg");
        Directory.CreateDirectory(Path.Combine(pkg, "js"));
        File.WriteAllText(Path.Combine(pkg, "remove.log"), removeLog + "\r\n");
        File.WriteAllText(Path.Combine(pkg, "new.html"), "new");
        File.WriteAllText(Path.Combine(pkg, "js", "app.js"), "js");
        new FastZip { Password = "<zip-password>" }.CreateZip(Path.Combine(tmp, "web7.zip"), pkg, true, null);
        Upload("web7.zip", Path.Combine(tmp, "web7.zip"));
        ServerVersion("1.0.0.0", 7);

        CheckVersion();

        Assert.False(File.Exists(P("page/old.html")));
        Assert.Equal(keepStays, File.Exists(P("page/keep.html")));
        Assert.Equal(keepStays, File.Exists(P("page/css/a.css")));
        Assert.Equal("new", File.ReadAllText(P("page/new.html")));
        Assert.Equal("js", File.ReadAllText(P("page/js/app.js")));
        Assert.Equal(7, (int)JObject.Parse(File.ReadAllText(P("WebConfig.json")))["AppWebId"]);
        Assert.False(File.Exists(P("web7.zip")));
    }

    [Fact]
    public void FirstWebPackageAppliesToThePageFolderAsBuilt()
    {
        string pkg = Path.Combine(tmp, "pkg");
        Directory.CreateDirectory(pkg);
        File.WriteAllText(Path.Combine(pkg, "remove.log"), "");
        File.WriteAllText(Path.Combine(pkg, "index.html"), "web3");
        new FastZip { Password = "<zip-password>" }.CreateZip(Path.Combine(tmp, "web3.zip"), pkg, true, null);
        Upload("web3.zip", Path.Combine(tmp, "web3.zip"));
        ServerVersion("1.0.0.0", 3);

        CheckVersion();

        Assert.Equal("web3", File.ReadAllText(P("page/index.html")));
        Assert.Equal(3, (int)JObject.Parse(File.ReadAllText(P("WebConfig.json")))["AppWebId"]);
    }

    [Theory]
    [InlineData(true, Web + "upgrade")]
    [InlineData(false, "")]
    public void ShowToolOrAnEmptyUpgradeUrlSkipsTheCheck(bool showTool, string url)
    {
        Config(url);
        CheckVersion(showTool ? "showtool" : "");
        Assert.False(File.Exists(P("WebConfig.json")));
    }
}
