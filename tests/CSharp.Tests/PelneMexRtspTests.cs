using System.Collections.Generic;
using System.Linq;
using PelneMex;
using PelneMex.VideoControls;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>001's CommonNetworkingLib against the stand-in NVR's RTSP source.</summary>
    public class PelneMexRtspTests : IClassFixture<RtspNvr>
    {
        private const string RegPath = @"HKEY_CURRENT_USER\Software\PelneMexRtspTests";
        private readonly RtspNvr nvr;

        public PelneMexRtspTests(RtspNvr nvr) { this.nvr = nvr; }

        [Fact]
        public void CloseRtspSessionsTearsDownCachedSessionsAndKeepsFailedOnes()
        {
            VEMpeg4DecoderCtrl d = new VEMpeg4DecoderCtrl();
            d.init(false, RegPath);
            Assert.True(d.loadFile(nvr.Url, 352, 240));
            string live = nvr.Server.RtspSessions.Keys.Single();
            CommonNetworkingLib.addRTSPSessionInfoToCache(new Dictionary<string, string> { { "4242", nvr.Url } }, RegPath + @"\Options", false);
            Assert.True(RtspNvr.WaitFor(() => CommonNetworkingLib.getCachedRTSPSessionInfo(RegPath + @"\Options").Count == 2));

            CommonNetworkingLib.closeRTSPSessions(null, RegPath + @"\Options", false);

            Assert.Empty(nvr.Server.RtspSessions);
            Assert.Equal(new[] { "4242" }, CommonNetworkingLib.getCachedRTSPSessionInfo(RegPath + @"\Options").Keys.ToArray());
            CommonNetworkingLib.removeCachedRTSPSessionInfo(new Dictionary<string, string> { { "4242", nvr.Url } }, RegPath + @"\Options", false);
            d.stopDecoding();
        }
    }
}
