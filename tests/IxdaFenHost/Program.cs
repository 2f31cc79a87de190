// Test host for tests/Erp.Tests: runs 002's AutoUpgrade.CheckVersion in a process of its own, because under Mono
// Application.StartupPath is the folder of the started executable (the test runner's, inside the SDK, when run in-process).
// Argument "showtool" sets FrameConfig.ShowTool.
using System.Linq;
using IxdaFen.SystemConfig;
using Pin.WinForm;

static class Program
{
    static void Main(string[] args)
    {
        FrameConfig.ShowTool = args.Contains("showtool");
        new AutoUpgrade().CheckVersion();
    }
}
