/*
 * Checks that a driver file exists in the system drivers folder and, if its size differs from an
 * expected byte count, overwrites it with the copy that sits beside the executable. Any exception
 * from the check or copy goes to the Application event log through WriteToEventLog.
 */
using System;
using System.Diagnostics;
using System.IO;

namespace DriverCopy
{
    internal static class modStartup
    {
        [STAThread]
        public static void Main()
        {
            try
            {
                if (File.Exists("c:\\windows\\system32\\Drivers\\ser2pl64.sys"))
                {
                    string strFile;
                    FileInfo fleDriver;

                    // confirm that the correct driver is inplace, if not, replace it with the correct one

                    fleDriver = new FileInfo("c:\\windows\\system32\\Drivers\\ser2pl64.sys");
                    // Only the size in bytes is compared, so a file of the expected size is left
                    // as it is.
                    if (fleDriver.Length != 97280)
                    {
                        strFile = System.Windows.Forms.Application.StartupPath;
                        // The separator is added only when missing, so "C:\App" becomes
                        // "C:\App\ser2pl64.sys".
                        if (!strFile.Trim().EndsWith("\\")) strFile += "\\";
                        strFile += "ser2pl64.sys";

                        // A missing source file or no write access throws, and the catch below
                        // logs it.
                        File.Copy(strFile, "c:\\windows\\system32\\Drivers\\ser2pl64.sys", true);
                    }
                }
            }
            catch (Exception ex)
            {
                WriteToEventLog("Unexpected Exception encountered.  Returned error is " + ex.Message, EventLogEntryType.Error);
            }
        }

        public static void WriteToEventLog(string Entry, EventLogEntryType EventType = EventLogEntryType.Information)
        {
            EventLog objEventLog = new EventLog();
            // Any exception here is discarded by the empty catch, so logging never throws back
            // into Main.
            try
            {
                // Register the App as an Event Source
                if (!EventLog.SourceExists("ELVIRIO Driver Copy")) EventLog.CreateEventSource("ELVIRIO Driver Copy", "Application");

                objEventLog.Source = "ELVIRIO Driver Copy";
                objEventLog.WriteEntry("Version: " + System.Windows.Forms.Application.ProductVersion + "\r\n" + "Username: " + Environment.UserName + "\r\n" + "Machine: " + Environment.MachineName + "\r\n" + "Message: " + Entry, EventType);
            }
            catch (Exception)
            {
            }
            finally
            {
                objEventLog.Dispose();
            }
        }
    }
}
