/*
 * Logs an error and a debug line through CommonLib and prints the log folder. It then sets http or
 * https for NVR URLs from the first argument. Finally it stores two RTSP session entries in the
 * registry cache at a path, reads them back, removes one by its key and prints the keys that
 * remain.
 */
using System;
using System.Collections.Generic;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe PelneMex [https] [registry path]: logs an error and debug information to the
    /// program's log files (rotated past 2,000,000 bytes), switches http/https, and keeps two RTSP
    /// sessions in the registry cache, reads them back and removes one.</summary>
    public static class PelneMex
    {
        public static void Run(string[] args)
        {
            CommonLib.logError("Example", "Run", new InvalidOperationException("an example error"));
            CommonLib.logDebugInfo(true, "Example", "Run", "an example debug line");
            // The path printed is the common application data folder, then a vendor folder, the
            // product name and logs.
            Console.WriteLine("logged to " + System.IO.Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                + @"\Northwind Systems\" + System.Windows.Forms.Application.ProductName + "/logs"));

            // https is chosen only when the first argument is exactly "https".
            CommonLib.Encrypted(args.Length > 0 && args[0] == "https");
            Console.WriteLine("NVR URLs start with " + CommonLib.ProtocolPrefix);

            string path = args.Length > 1 ? args[1] : @"HKEY_CURRENT_USER\Software\Examples\PelneMex";
            // Session ids are the keys and RTSP URLs the values.
            CommonNetworkingLib.addRTSPSessionInfoToCache(new Dictionary<string, string>
            {
                { "12345", "rtsp://127.0.0.1:5555/camera1.sdp" },
                { "67890", "rtsp://127.0.0.1:5556/camera2.sdp" },
            }, path, false);
            var cached = CommonNetworkingLib.getCachedRTSPSessionInfo(path);
            // A null read means nothing was cached at that path, and the example stops there.
            if (cached == null)
            {
                Console.WriteLine("no sessions cached under " + path + " (the cache is kept under HKEY_CURRENT_USER only)");
                return;
            }
            foreach (var kv in cached)
                Console.WriteLine("cached session " + kv.Key + " " + kv.Value);
            // Entries are removed by key; the value is given empty.
            CommonNetworkingLib.removeCachedRTSPSessionInfo(new Dictionary<string, string> { { "12345", "" } }, path, false);
            // Only 67890 should remain.
            Console.WriteLine("after removing 12345: " + string.Join(", ", CommonNetworkingLib.getCachedRTSPSessionInfo(path).Keys));
        }
    }
}
