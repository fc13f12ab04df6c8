using System;
using com.mivibex.TXVZCommunication;
using NvrStandIn;
using PelneMex;

namespace Examples
{
    /// <summary>Examples.exe commivibexTXVZCommunication [nvr-address user password]: the NVR's camera list
    /// (getCamListXML) as TXVZCamera objects; without arguments from a stand-in NVR started here.</summary>
    public static class commivibexTXVZCommunication
    {
        public static void Run(string[] args)
        {
            NvrServer nvr = args.Length < 3 ? new NvrServer(NvrServer.FreePort(), "admin", "admin").Start() : null;
            CommonLib.Encrypted(false);
            try
            {
                var list = nvr != null ? new TXVZCameraList(nvr.Address, nvr.User, nvr.Password, false, 3000)
                                       : new TXVZCameraList(args[0], args[1], args[2], false, 3000);
                Console.WriteLine(list.Count + " cameras:" + list);
            }
            catch (System.Net.WebException e)
            {
                // A refused login, an error status or a timeout: the list throws and is not built.
                Console.WriteLine("no camera list: " + e.Message);
            }
            if (nvr != null) nvr.Stop();
        }
    }
}
