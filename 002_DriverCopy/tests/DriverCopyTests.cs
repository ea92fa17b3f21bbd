/*
 * Tests that startup replaces the installed serial driver with the shipped copy only when its size
 * differs from 97280 bytes. A missing shipped copy should instead produce an event-log entry. Each
 * test builds both files in a private working folder, runs modStartup.Main and inspects the
 * results.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace DriverCopy.Tests
{
    // Under Mono the program's Windows paths name files of those literal names: the installed
    // driver lies in the working folder, the shipped copy in the folder above the exe's.
    public class DriverCopyTests : IDisposable
    {
        const string Installed = "c:\\windows\\system32\\Drivers\\ser2pl64.sys";
        readonly string shipped = Application.StartupPath + "\\ser2pl64.sys";
        /// <summary>
        /// xUnit builds a new instance per test, so each test gets its own random folder and leaves
        /// no files behind for the others.
        /// </summary>
        readonly string work = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        readonly string previous = Environment.CurrentDirectory;

        public DriverCopyTests()
        {
            Directory.CreateDirectory(work);
            Environment.CurrentDirectory = work;
            // Mono's local event log stores entries as files under this folder, which the third
            // test reads back.
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" + Path.Combine(work, "log"));
        }

        public void Dispose()
        {
            Environment.CurrentDirectory = previous;
            // The shipped copy lies outside the work folder, so it needs its own delete.
            File.Delete(shipped);
            Directory.Delete(work, true);
        }

        [Fact]
        public void ReplacesADriverOfTheWrongSize()
        {
            // Filling with 7s makes a real copy tell apart from the zero-filled installed file.
            File.WriteAllBytes(shipped, Enumerable.Repeat((byte)7, 97280).ToArray());
            File.WriteAllBytes(Installed, new byte[1000]);

            modStartup.Main();

            Assert.Equal(File.ReadAllBytes(shipped), File.ReadAllBytes(Installed));
        }

        [Fact]
        public void LeavesADriverOf97280Bytes()
        {
            File.WriteAllBytes(shipped, Enumerable.Repeat((byte)7, 97280).ToArray());
            File.WriteAllBytes(Installed, new byte[97280]);

            modStartup.Main();

            // All zeros means no copy happened, since a copy would bring the 7s.
            Assert.Equal(new byte[97280], File.ReadAllBytes(Installed));
        }

        [Fact]
        public void LogsTheErrorWhenTheShippedCopyIsMissing()
        {
            File.WriteAllBytes(Installed, new byte[1000]);

            modStartup.Main();

            // Every log file is joined so the message is found wherever Mono stored it.
            string entries = string.Concat(Directory.GetFiles(Path.Combine(work, "log"), "*", SearchOption.AllDirectories).Select(File.ReadAllText));
            Assert.Contains("Unexpected Exception encountered.", entries);
            Assert.Equal(1000, new FileInfo(Installed).Length);
        }
    }
}
