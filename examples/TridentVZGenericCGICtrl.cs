using System;
using com.mivibex.TXVZCommunication;
using NvrStandIn;
using PelneMex;
using TridentVZGenericCGICtrl;

namespace Examples
{
    /// <summary>Examples.exe TridentVZGenericCGICtrl [camIndex uniqueId [nvr-address user password]]: sets a
    /// camera's unique id on the NVR (without an address at a stand-in NVR started here) and shows the list.</summary>
    public static class TridentVZGenericCGICtrl
    {
        public static void Run(string[] args)
        {
            NvrServer nvr = args.Length < 5 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            CommonLib.Encrypted(false);
            var cgi = new TridentGenericCGICls(nvr != null ? nvr.Address : args[2]);
            cgi.USERNAME = nvr != null ? nvr.User : args[3];
            cgi.PASSWORD = nvr != null ? nvr.Password : args[4];
            string cam = args.Length > 0 ? args[0] : "0", id = args.Length > 1 ? args[1] : "GATE-1";
            Console.WriteLine("setCamUniqueID(" + cam + ", " + id + "): " + cgi.setCamUniqueID(cam, id, 0));
            if (nvr != null)
            {
                foreach (TXVZCamera c in new TXVZCameraList(nvr.Address, nvr.User, nvr.Password, false, 3000))
                    Console.WriteLine(c.camIndex + " " + c.name + ": unique id '" + c.uniqueID + "'");
                nvr.Stop();
            }
        }
    }
}
