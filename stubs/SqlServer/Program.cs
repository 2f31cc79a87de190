// Stand-in for Microsoft SQL Server: not the real product. Entry point of the TDS server over SQLite.
using System.Net;
using System.Net.Sockets;
namespace SqlServerStandIn;
static class Program
{
    static void Main(string[] a)
    {
        int port = 14330; string data = "data";
        for (int i = 0; i + 1 < a.Length; i++)
        { if (a[i] == "--port") port = int.Parse(a[++i]); else if (a[i] == "--data") data = a[++i]; }
        Engine.DataDir = Path.GetFullPath(data);
        Directory.CreateDirectory(Engine.DataDir);
        var l = new TcpListener(IPAddress.Loopback, port);
        l.Start();
        Console.WriteLine($"SQL Server stand-in on 127.0.0.1:{port}, data {Engine.DataDir}");
        while (true)
        {
            var c = l.AcceptTcpClient();
            new Thread(() => new Session(c).Run()) { IsBackground = true }.Start();
        }
    }
}
