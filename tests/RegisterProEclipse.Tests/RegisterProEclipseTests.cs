/*
 * Tests that RegisterProEclipse.exe, run in a scratch folder, swaps which Eclipse.ocx the regsvr32
 * record holds: with no arguments the proEclipse copy replaces the Eclipse one, and with -u the
 * Eclipse one comes back. Run waits for the process to exit, so each assertion reads the record
 * only after the program has finished.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace RegisterProEclipse.Tests
{
    public class RegisterProEclipseTests
    {
        // Under Mono the Program Files folder is "", so the program finds Valnebex\... in its
        // working directory; the regsvr32 stand-in beside the tests is found on PATH.
        static void Run(string folder, string record, string args)
        {
            string here = AppDomain.CurrentDomain.BaseDirectory;
            var start = new ProcessStartInfo(Path.Combine(here, "RegisterProEclipse.exe"), args)
            {
                UseShellExecute = false,
                WorkingDirectory = folder,
            };
            // The test folder comes first on PATH, so its regsvr32 is found before any other.
            start.EnvironmentVariables["PATH"] = here + Path.PathSeparator + Environment.GetEnvironmentVariable("PATH");
            start.EnvironmentVariables["REGSVR32_RECORD"] = record;
            using (var process = Process.Start(start))
                process.WaitForExit();
        }

        [Fact]
        public void SwapsTheRegisteredControlAndBack()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            string eclipse = Path.Combine(folder, "Valnebex", "Eclipse", "Eclipse.ocx");
            string proEclipse = Path.Combine(folder, "Valnebex", "proEclipse", "Eclipse.ocx");
            string record = Path.Combine(folder, "registered.txt");
            Directory.CreateDirectory(Path.GetDirectoryName(eclipse));
            Directory.CreateDirectory(Path.GetDirectoryName(proEclipse));
            // The files may be empty but must exist, or regsvr32 fails with exit code 3 and leaves
            // the record unchanged.
            File.WriteAllText(eclipse, "");
            File.WriteAllText(proEclipse, "");
            File.WriteAllLines(record, new[] { eclipse });
            try
            {
                Run(folder, record, "");
                Assert.Equal(new[] { proEclipse }, File.ReadAllLines(record));
                Run(folder, record, "-u");
                Assert.Equal(new[] { eclipse }, File.ReadAllLines(record));
            }
            finally
            {
                // Deletes the record along with the controls, even when an assertion fails.
                Directory.Delete(folder, true);
            }
        }
    }
}
