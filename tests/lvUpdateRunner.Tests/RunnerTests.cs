using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace lvUpdateRunner.Tests
{
    /// <summary>Starts lockViewUpdate.exe (007) under Mono as LockServ does and reads what it prints.</summary>
    public class RunnerTests
    {
        private static string[] Run(string args)
        {
            var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lockViewUpdate.exe");
            var psi = new ProcessStartInfo("mono", "\"" + exe + "\" " + args)
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
            };
            using (var p = Process.Start(psi))
            {
                var output = p.StandardOutput.ReadToEnd();
                Assert.True(p.WaitForExit(120000));
                return output.Replace("\r", "").TrimEnd('\n').Split('\n');
            }
        }

        [Fact]
        public void UpdateFromAllLocksPrintsVersionsAndResult()
        {
            var lines = Run("/a");
            Assert.Equal("Runner Version=1.04", lines[0]);
            Assert.Equal("DLL Version=221007", lines[1]);
            Assert.Equal("DLL Starting", lines[2]);
            Assert.Matches(@"^DLL Result=\d+$", lines[3]);
        }

        [Fact]
        public void AnyOtherArgumentDoesNothing()
        {
            var lines = Run("/x");
            Assert.Equal("No action performed (use /a for update)", lines[2]);
            Assert.Equal(3, lines.Length);
        }
    }
}
