/*
 * Exercises CommonLib and CommonNetworkingLib helpers that keep static or on-disk state. The
 * protocol prefix follows a global flag set by Encrypted. Error logs are rotated by size, and
 * debug logs are written under a private startup path reached by reflection. RTSP session entries
 * are cached in the current user's registry hive and removed by key. Each test uses a GUID-named
 * directory, file or key and deletes it when done.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class PelneMexTests
    {
        [Fact]
        public void ProtocolPrefixFollowsEncrypted()
        {
            // Encrypted changes a static setting shared by every caller; the test leaves it at
            // false.
            CommonLib.Encrypted(true);
            Assert.Equal("https://", CommonLib.ProtocolPrefix);
            CommonLib.Encrypted(false);
            Assert.Equal("http://", CommonLib.ProtocolPrefix);
        }

        [Fact]
        public void ErrorLogRotatesPastTwoMillionBytes()
        {
            // A GUID-named temp directory keeps runs apart; logError is given it as the base
            // directory.
            string dir = Path.Combine(Path.GetTempPath(), "PelneMexTests" + Guid.NewGuid().ToString("N"));
            // The log for app "Rot" is dir/logs/RotLog.log, and a rotated log becomes
            // RotLog_old.log beside it.
            string log = Path.Combine(dir, "logs", "RotLog.log");
            string old = Path.Combine(dir, "logs", "RotLog_old.log");
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(log));
                // Exactly the limit: not rotated, the entry is appended.
                File.WriteAllBytes(log, new byte[2000000]);
                CommonLib.logError("Rot", dir, "first", new Exception("one"));
                Assert.False(File.Exists(old));
                long full = new FileInfo(log).Length;
                Assert.True(full > 2000000);

                // Past the limit: the full file becomes _old and the entry starts a new file.
                CommonLib.logError("Rot", dir, "second", new Exception("two"));
                // The rotated file has the length of the full log: the whole file was renamed, not
                // trimmed.
                Assert.Equal(full, new FileInfo(old).Length);
                string text = File.ReadAllText(log);
                Assert.Contains("second: System.Exception: two", text);
                // Each entry carries a line of asterisks as a separator.
                Assert.Contains("*****", text);
                Assert.DoesNotContain("first", text);
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void DebugInfoIsLoggedOnlyWhenAsked()
        {
            // logDebugInfo takes no directory, so the private static AppStartupPath is read to
            // find where it writes.
            string dir = (string)typeof(CommonLib).GetField("AppStartupPath", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null) + "/logs/";
            string app = "Dbg" + Guid.NewGuid().ToString("N");
            // With the flag false nothing is written, not even an empty file.
            CommonLib.logDebugInfo(false, app, "fn", "skipped");
            Assert.False(File.Exists(dir + app + "DebugInfo.log"));
            CommonLib.logDebugInfo(true, app, "fn", "written");
            try
            {
                Assert.Contains("fn: written", File.ReadAllText(dir + app + "DebugInfo.log"));
            }
            finally
            {
                File.Delete(dir + app + "DebugInfo.log");
            }
        }

        [Fact]
        public void RtspSessionsAreCachedInTheRegistry()
        {
            // A GUID in the key name keeps runs apart; the path carries the hive name as its first
            // part.
            string path = @"HKEY_CURRENT_USER\Software\PelneMexTests" + Guid.NewGuid().ToString("N");
            var sessions = new Dictionary<string, string>
            {
                { "12345", "rtsp://127.0.0.1:5555/camera1.sdp" },
                { "67890", "rtsp://127.0.0.1:5556/camera2.sdp" },
            };
            CommonNetworkingLib.addRTSPSessionInfoToCache(sessions, path, false);
            // Every pair written reads back with the same keys and values.
            Assert.Equal(sessions, CommonNetworkingLib.getCachedRTSPSessionInfo(path));
            // Only the current user's hive is used.
            Assert.Null(CommonNetworkingLib.getCachedRTSPSessionInfo(path.Replace("HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE")));

            // Removal goes by key: the empty URL still removes 12345.
            CommonNetworkingLib.removeCachedRTSPSessionInfo(new Dictionary<string, string> { { "12345", "" } }, path, false);
            Assert.Equal(new[] { "67890" }, CommonNetworkingLib.getCachedRTSPSessionInfo(path).Keys);
            // Removing the whole set again, 12345 included, empties the cache, and an empty cache
            // reads back as null.
            CommonNetworkingLib.removeCachedRTSPSessionInfo(sessions, path, false);
            Assert.Null(CommonNetworkingLib.getCachedRTSPSessionInfo(path));
            // Deletes the test key, given as a path relative to HKEY_CURRENT_USER.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(path.Substring(@"HKEY_CURRENT_USER\".Length));
        }
    }
}
