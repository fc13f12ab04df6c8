/*
 * Checks CommonNetworkingLib's RTSP session handling against an RtspNvr fixture that the class
 * shares. The first test lets a decoder open a real session and adds a second cached entry that
 * the server does not know. It expects closeRTSPSessions with no list to tear down the live
 * session while the unknown entry stays in the registry cache. The second test acts as the server
 * itself on a raw socket, so it can read the exact TEARDOWN line and see the client close
 * afterwards.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using PelneMex;
using PelneMex.VideoControls;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>001's CommonNetworkingLib against the stand-in NVR's RTSP source.</summary>
    public class PelneMexRtspTests : IClassFixture<RtspNvr>
    {
        /// <summary>
        /// Registry root for these tests; the session cache is read and written under its Options
        /// subkey.
        /// </summary>
        private const string RegPath = @"HKEY_CURRENT_USER\Software\PelneMexRtspTests";
        private readonly RtspNvr nvr;

        public PelneMexRtspTests(RtspNvr nvr) { this.nvr = nvr; }

        [Fact]
        public void CloseRtspSessionsTearsDownCachedSessionsAndKeepsFailedOnes()
        {
            VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
            d.init(false, RegPath);
            Assert.True(d.loadFile(nvr.Url, 352, 240));
            // Single throws unless the decoder's loadFile left exactly one session open on the
            // server.
            string live = nvr.Server.RtspSessions.Keys.Single();
            // Adds an entry for session 4242 on the same URL, a session the server never issued.
            CommonNetworkingLib.addRTSPSessionInfoToCache(new Dictionary<string, string> { { "4242", nvr.Url } }, RegPath + @"\Options", false);
            // Polled rather than read once, because the decoder's own cache entry may land later;
            // 2 means its entry plus 4242.
            Assert.True(RtspNvr.WaitFor(() => CommonNetworkingLib.getCachedRTSPSessionInfo(RegPath + @"\Options").Count == 2));

            // A null list closes whatever the cache holds, here the decoder's session and 4242.
            CommonNetworkingLib.closeRTSPSessions(null, RegPath + @"\Options", false);

            Assert.Empty(nvr.Server.RtspSessions);
            // Only the entry whose teardown failed stays in the cache.
            Assert.Equal(new[] { "4242" }, CommonNetworkingLib.getCachedRTSPSessionInfo(RegPath + @"\Options").Keys.ToArray());
            CommonNetworkingLib.removeCachedRTSPSessionInfo(new Dictionary<string, string> { { "4242", nvr.Url } }, RegPath + @"\Options", false);
            d.stopDecoding();
        }

        [Fact]
        public void TeardownIsAWellFormedRequestOnAConnectionThatIsClosedAfterIt()
        {
            // Port 0 takes a free port, read back from LocalEndpoint to build the URL.
            TcpListener decoder = new TcpListener(IPAddress.Loopback, 0);
            decoder.Start();
            string url = "rtsp://127.0.0.1:" + ((IPEndPoint)decoder.LocalEndpoint).Port + "/camera0.sdp";
            string requestLine = null;
            int afterReply = -1;
            Thread server = new Thread(() =>
            {
                using (TcpClient c = decoder.AcceptTcpClient())
                {
                    NetworkStream s = c.GetStream();
                    // Keeps the one-byte read below from blocking the thread past five seconds.
                    s.ReadTimeout = 5000;
                    requestLine = new StreamReader(s, Encoding.ASCII).ReadLine();
                    byte[] reply = Encoding.ASCII.GetBytes("RTSP/1.0 200 OK\r\nCSeq: 4\r\nSession: 4242\r\n\r\n");
                    s.Write(reply, 0, reply.Length);
                    // Read returns 0 once the client closes its side; a timeout throws IOException
                    // and leaves afterReply at -1.
                    try { afterReply = s.Read(new byte[1], 0, 1); } catch (IOException) { }
                }
            });
            server.Start();

            CommonNetworkingLib.closeRTSPSessions(new Dictionary<string, string> { { "4242", url } }, RegPath + @"\Options", false);

            // Join waits for the thread, so requestLine and afterReply are final before they are
            // asserted.
            Assert.True(server.Join(10000));
            decoder.Stop();
            Assert.Equal("TEARDOWN " + url + " RTSP/1.0", requestLine);
            // 0: the client closed its end once the teardown was answered.
            Assert.Equal(0, afterReply);
        }
    }
}
