// NvrHttps: the stand-in NVR over https, as an NVR answers when its clients are set to encrypted. HttpsAddress is a
// TLS port of 127.0.0.1 in front of the http port: each connection is decrypted with the stand-in's own
// self-signed certificate (Certificate, which no machine trusts, as an NVR's own) and passed on to the http port,
// so every CGI answers the same over both. The port opens on the first use of HttpsAddress and closes when the
// server stops.
using System;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Threading;

namespace NvrStandIn
{
    public partial class NvrServer
    {
        /// <summary>The stand-in's self-signed certificate (CN=NVR), with its key.</summary>
        public static readonly X509Certificate2 Certificate = new X509Certificate2(Convert.FromBase64String(
              "MIIJQQIBAzCCCQcGCSqGSIb3DQEHAaCCCPgEggj0MIII8DCCA6cGCSqGSIb3DQEHBqCCA5gwggOUAgEAMIIDjQYJKoZIhvcNAQcB"
            + "MBwGCiqGSIb3DQEMAQMwDgQITT43V0soMiICAggAgIIDYFswiw7tVisE3tEupJlNG4Sy2n0jLrju8jCydIFo8Sn+7a+ttuDp+OXd"
            + "5lYlBJyP8beP+iwJFtbtVOr1eMxnZA37xxiitlXIUc/RNlHOkCABcwzy+0Br3zA2X32yJbb0J28Q/nVnPciOJOMJR/Sp3rDfM8C9"
            + "Je3UCQUSXTEf+gMWue6/VCIOeCVnOFhfwXk/X2vqlcH1yM3I1T5Qqdj4k4re/gjgRh3TreOlpnDeyWoF23Vb3S2Yr1rL/addAD8t"
            + "J4yD7ontBqOkYB3YnzZpEa4kXPHGHP+FgLqI4H8nga6BasU+mp3AjVDvcTeqLztoUdhRLOLL/4fHlsHoy+6/GzrG2AZP/1HmggZH"
            + "4LA57r6CE/azH5yzlwl7iRtKWE7uvnpVYiJYLzIWrWYNLDRPKsC0q2QnAe3/qjsVU+OZyadr1B5vrnShKvKsxh+ncLHimzAgJ6Py"
            + "+XkQN5W1w0+98osFmUGvANAb8RIqjACiyovfRmwYZZZ1WhMWJXEJO+bLqpdP6DRCw8XNzUTK9kY1Bgptqj+EWlyP88bl9lo3vrom"
            + "xqqC1yoTVlGCbe5ICTV8oB5g/iX2Kkb6dzTo/66gE5d2SqFyVmFfN537wbbwzL7zihXyyXjRWK+k9szp2C7nuUc0bGU5OPWZW3MK"
            + "V9Psy3YiV3MEehVhanmQcVDD+FhiCdaG8Jz86K+nOMJCgereLCOpEivWKRJ4K7CiY69LkrhX2XEeHNy46CjXnXr1ty5rrr2TM46g"
            + "Fp74Hgy+E1uPtILmAhfXO4Hh4EG6cjugWpM7rL4NBZbZTBhTkCvVDZfMBcBuuoYCAVz+1S/Jb61PafjA+K2CGTWW/HWEm2in6Te9"
            + "dmyTQKIaGsQCWow2Wc7+IuVD2srErmsO77aZpzwF2byOc9bwynGDAjWnh7SA2zquXv8lJKP3b45X0aZ1oQ6DaE90F3h/gj87d4vo"
            + "P6cZVZ1bQdrGcrqj4HLWDDD34En0/V7WWHURpLB6q3mFw0iMmX1k/OgFJp4gsNIa2jdVLCtdCHgP+CoJiScrhkGs1YJ0UQEqYsih"
            + "lhDzIGbyRmwWtzJFV7zHSgvPeHCVQPK2ss44qtjZzSn8vfpgA9DTihGOtQLjPM8wJIQ+DES6IxYwxco8SAC8t+7PUwGK++hVpjCC"
            + "BUEGCSqGSIb3DQEHAaCCBTIEggUuMIIFKjCCBSYGCyqGSIb3DQEMCgECoIIE7jCCBOowHAYKKoZIhvcNAQwBAzAOBAjiaBCogsrn"
            + "QgICCAAEggTI2nFX+3Tnriej9lV6nZ55FsyqHCTx+95cWIrtyGW+Rm7AzqZ2BoemybRDI5OxXyN1li6KtR9q8ZTUUdstgllNTl2m"
            + "YGjvBYWTYSZp6HOkyq21pfWxMtnbqv2IyaC5/3DgLuUFIqcp1NjGNqgGJ9nII/ukDeEh//ILc+BNQgHE7hpr6pK5ctEeEK0LpACN"
            + "4ZCI2FFewQprNZuF8JunG0SuFjLqWdSlrydLzFEQYlewekoCQsySzKBEgQQY5n+xUALqwlZ2klJ/Ky7sQWHMI8C29sjb2txNT1BI"
            + "oi2fcwlzELDYBJPsueuYBRmhG9W1LyZE/JWkxzPkDvzmLoyDhCnARFokYUx5NSfgyhcuhM27H7svOfmVsYnxd3Z/xroRDAS0/vxw"
            + "aogxM9ZlJ6ZrgqXpPlf2Adgz4Tt+/DtITrDkmMqgo6LhwfNH5QZU4KVqvQicdj5/YSu1HPY5aMjwDicoYDCaQKdDI5yIH3E3pt4/"
            + "JS+6bRgBP0vb582OYbHq2SJsClFyTAvO5S4oay+M9Fx/K5bU1moJ3sX3Iksuu6kEs8TU47UlBYKFUbwXF9R7WbqMd3UK2b+vVGaR"
            + "+cbpJHm491vQBCXvUrscnqFrIDhwBmt8SF1CuZ9QUknEYKd/nNj9uwgdEsyzq9Nci/77P7w1NZaci8X3lqL8j54LGg4AfPyMX5Gz"
            + "h8cNwKSPZCt2p9PVeF0VRd6L/iyLrg5riUTvD5YdbJz7KG7WBCiAXVR0EuOGBaH3+60VHnwXL/IGAZm54zdEv4EdhHGNc8SULl1S"
            + "r0DvxC2LIzd+/xdSTjfsCXsE987hBX2+6kcdK6QWg4SBZhUsLLzJ5B737TesksRdhDlfZjOLoBxxXWY8C2R7Rdp4TPQvpOWp4HXD"
            + "ph991obG/1e8jgRLcydC1K3QBeSso6Q5zaSEK8BblgDac5muJAcqJ44x2R4Jxz2oe3HQvs/0tmsoYBnu+vDx/FTmvajvsj0N26qr"
            + "G+9lBasfNUgyY/XhP6mMxlZxdPfuCKj8q/SewtrCZfkVqWvUmVz0TE6kcW0JmUJql3MRAbx8a0fNnd1qy8WWri1+Oq0Xpoy0t0kT"
            + "V6tK1oPIpRVl5vPnkHRM/MO1tnntyV+1eJtP8fMNRQhOgIxtMESmnwICj4ZqI7huju2nlKTFQygZ+Lh2JCsSXAQBKO8IKM04npwJ"
            + "0IHgkpfUL2nICEzmKTefBKATxa8+D6EIZ/99Gx98+ZTJmcDapPGNvwmLaCxmEMPAqfWwB2CYNRHVYCRpAvyKuCmSqyk76zV04jyc"
            + "dybz3TJRQ8wgwVWOvMYJr964hVMknB3r+uVlLxetSCad2IjpaTQiKQt9zWD+z6vClWFXKSMpeeuimBCTWGtZyRSHt14JhpL7Aor0"
            + "r2n6p2iWf3Jbax+lJOKVdyjVxMDZWqLG3GEPCDSINblMSUdRLKbbk2UTkPRDr/0C1f6MMRZXuzc9FuLDRln8luJuTAwH2IBW66Lw"
            + "X5jMsTDJRJ/Ag94OEegBsKpJWULgAnLKyRJ+hFOFUzy+WNk2y+lFbAdQh9gXtAe42PEHYI8hMKB8f4B2nVWsKJcFMY4aU+zCi6mv"
            + "jNTBSm1Ncy6id1VCP0j1WN9OJ5f7ij0jSYyldMRYS5yxMSUwIwYJKoZIhvcNAQkVMRYEFEEYr4dR77wqtEKwyG5Fib2F9A1TMDEw"
            + "ITAJBgUrDgMCGgUABBTxfG4b7s6Er3uxKBpPOYAqkLZL3gQI6ps2HbvyBtUCAggA"), "nvr");

        private readonly object httpsLock = new object();
        private TcpListener httpsListener;

        /// <summary>Address of the https port, as the parts take it in their NvrIP/ZerverIP settings.</summary>
        public string HttpsAddress
        {
            get
            {
                lock (httpsLock)
                {
                    if (httpsListener == null)
                    {
                        var l = new TcpListener(IPAddress.Loopback, 0);
                        l.Start();
                        httpsListener = l;
                        new Thread(() => AcceptHttps(l)) { IsBackground = true, Name = "NvrStandIn https" }.Start();
                    }
                    return "127.0.0.1:" + ((IPEndPoint)httpsListener.LocalEndpoint).Port;
                }
            }
        }

        [NvrStop]
        private void StopHttps()
        {
            lock (httpsLock)
            {
                if (httpsListener != null) httpsListener.Stop();
                httpsListener = null;
            }
        }

        private void AcceptHttps(TcpListener l)
        {
            while (true)
            {
                TcpClient c;
                try { c = l.AcceptTcpClient(); } catch { return; }
                new Thread(() => ServeHttps(c)) { IsBackground = true }.Start();
            }
        }

        /// <summary>Decrypts one connection to the http port: the request one way, the answer back, until either side closes.</summary>
        private void ServeHttps(TcpClient c)
        {
            try
            {
                using (c)
                using (var tls = new SslStream(c.GetStream()))
                using (var http = new TcpClient("127.0.0.1", Port))
                {
                    tls.AuthenticateAsServer(Certificate);
                    var plain = http.GetStream();
                    new Thread(() => { try { tls.CopyTo(plain); } catch { } try { http.Client.Shutdown(SocketShutdown.Send); } catch { } }) { IsBackground = true }.Start();
                    plain.CopyTo(tls);
                }
            }
            catch { }
        }
    }
}
