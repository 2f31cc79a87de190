// Stand-in for the external updater HFUpgrade.exe (started by IxdaFen's AutoUpgrade.CheckVersion as
// "HFUpgrade.exe <AppFileName> <UpgradeZipName> <DownUrl>"): not the real product. It only records the
// arguments it was started with, one line per start, in HFUpgrade.log beside itself.
using System;
using System.IO;

static class Program
{
    static void Main(string[] args)
    {
        string log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HFUpgrade.log");
        File.AppendAllText(log, string.Join(" ", args) + Environment.NewLine);
    }
}
