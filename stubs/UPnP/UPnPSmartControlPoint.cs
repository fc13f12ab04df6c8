// UPnP stand-in: a small working replacement for the third-party UPnP control-point stack
// (namespaces Intel.UPNP and Intel.Utilities) that 038 BeltaLin calls. No registry serves that stack,
// so this folder holds only the types and members 038 uses, written from those callers:
// UPnPSmartControlPoint (SSDP M-SEARCH for one device type, ssdp:alive/byebye and expiry, the device's
// description and SCPDs fetched over HTTP), UPnPDevice, UPnPService (SOAP actions, GENA events),
// UPnPStateVariable, UPnPAction, UPnPArgument, UPnPInvokeException and WeakEvent.
// SSDP runs on the loopback interface: the multicast group 239.255.255.250:1900 is joined and searched
// on 127.0.0.1 only, so all traffic stays on this machine.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Intel.UPNP
{
    public class UPnPSmartControlPoint
    {
        public delegate void DeviceHandler(UPnPSmartControlPoint sender, UPnPDevice device);
        public delegate void ServiceHandler(UPnPSmartControlPoint sender, UPnPService service);

        public event DeviceHandler OnAddedDevice;
        public event DeviceHandler OnRemovedDevice;

        internal static readonly IPEndPoint Group = new IPEndPoint(IPAddress.Parse("239.255.255.250"), 1900);

        private class Known
        {
            public UPnPDevice Root, Match;
            public DateTime Expires;
        }

        private readonly string filter;
        private readonly UdpClient search;
        private readonly UdpClient notify;
        private readonly Dictionary<string, Known> devices = new Dictionary<string, Known>();
        private readonly HashSet<string> pending = new HashSet<string>();
        private readonly Timer expiry;

        /// <summary>Starts searching for devices of the type deviceURN (any version from it up); each one found is
        /// reported to onAddedDevice, each that says byebye or whose announcement expires to OnRemovedDevice.</summary>
        public UPnPSmartControlPoint(DeviceHandler onAddedDevice, ServiceHandler onAddedService, string deviceURN)
        {
            filter = deviceURN ?? "upnp:rootdevice";
            if (onAddedDevice != null) OnAddedDevice += onAddedDevice;
            search = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0));
            search.Client.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, IPAddress.Loopback.GetAddressBytes());
            notify = new UdpClient { ExclusiveAddressUse = false };
            notify.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            notify.Client.Bind(new IPEndPoint(IPAddress.Any, Group.Port));
            notify.JoinMulticastGroup(Group.Address, IPAddress.Loopback);
            foreach (UdpClient socket in new[] { search, notify })
                new Thread(Receive) { IsBackground = true, Name = "SSDP " + filter }.Start(socket);
            expiry = new Timer(Expire, null, 1000, 1000);
            Rescan();
        }

        /// <summary>Sends an M-SEARCH for the device type; devices not yet known are added when they answer.</summary>
        public void Rescan()
        {
            byte[] msg = Encoding.ASCII.GetBytes("M-SEARCH * HTTP/1.1\r\nHOST: 239.255.255.250:1900\r\nMAN: \"ssdp:discover\"\r\nMX: 1\r\nST: " + filter + "\r\n\r\n");
            search.Send(msg, msg.Length, Group);
        }

        /// <summary>Forgets the device (the root device it belongs to), so that the next search finds it again.</summary>
        public void ForceDisposeDevice(UPnPDevice device)
        {
            lock (devices)
                foreach (KeyValuePair<string, Known> k in new List<KeyValuePair<string, Known>>(devices))
                    if (k.Value.Root == device || k.Value.Match == device) devices.Remove(k.Key);
        }

        private void Receive(object socket)
        {
            IPEndPoint from = new IPEndPoint(IPAddress.Any, 0);
            while (true)
            {
                string msg;
                try
                {
                    msg = Encoding.ASCII.GetString(((UdpClient)socket).Receive(ref from));
                }
                catch (SocketException) { continue; }
                catch (ObjectDisposedException) { return; }
                try
                {
                    Handle(msg);
                }
                catch (Exception) { }
            }
        }

        private void Handle(string msg)
        {
            string[] lines = msg.Split(new[] { "\r\n" }, StringSplitOptions.None);
            bool response = lines[0].StartsWith("HTTP/1.1 200", StringComparison.OrdinalIgnoreCase);
            if (!response && !lines[0].StartsWith("NOTIFY", StringComparison.OrdinalIgnoreCase)) return;
            Dictionary<string, string> h = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string line in lines)
            {
                int colon = line.IndexOf(':');
                if (colon > 0 && !line.StartsWith("HTTP/") && !line.StartsWith("NOTIFY")) h[line.Substring(0, colon).Trim()] = line.Substring(colon + 1).Trim();
            }
            string type, usn, location, nts, cache;
            h.TryGetValue(response ? "ST" : "NT", out type);
            h.TryGetValue("USN", out usn);
            h.TryGetValue("NTS", out nts);
            if (type == null || usn == null || !Matches(type)) return;
            string uuid = usn.Split(new[] { "::" }, StringSplitOptions.None)[0];
            if (nts == "ssdp:byebye")
            {
                Remove(uuid);
                return;
            }
            if (!h.TryGetValue("LOCATION", out location)) return;
            int maxAge = 1800;
            if (h.TryGetValue("CACHE-CONTROL", out cache) && cache.Contains("="))
                int.TryParse(cache.Substring(cache.IndexOf('=') + 1).Trim(), out maxAge);
            Seen(uuid, new Uri(location), maxAge);
        }

        private bool Matches(string type)
        {
            if (type == filter) return true;
            int colon = filter.LastIndexOf(':');
            return filter.StartsWith("urn:") && type.StartsWith(filter.Substring(0, colon + 1), StringComparison.Ordinal);
        }

        private void Seen(string uuid, Uri location, int maxAge)
        {
            lock (devices)
            {
                Known known;
                if (devices.TryGetValue(uuid, out known))
                {
                    known.Expires = DateTime.UtcNow.AddSeconds(maxAge);
                    return;
                }
                if (!pending.Add(uuid)) return;
            }
            ThreadPool.QueueUserWorkItem(delegate
            {
                Known known = null;
                try
                {
                    UPnPDevice root = UPnPDevice.Fetch(location);
                    UPnPDevice match = root.Find(filter);
                    if (match != null) known = new Known { Root = root, Match = match, Expires = DateTime.UtcNow.AddSeconds(maxAge) };
                }
                catch (Exception) { }
                lock (devices)
                {
                    pending.Remove(uuid);
                    if (known == null || devices.ContainsKey(uuid)) return;
                    devices[uuid] = known;
                }
                DeviceHandler added = OnAddedDevice;
                if (added != null) added(this, known.Match);
            });
        }

        private void Remove(string uuid)
        {
            Known known;
            lock (devices)
            {
                if (!devices.TryGetValue(uuid, out known)) return;
                devices.Remove(uuid);
            }
            DeviceHandler removed = OnRemovedDevice;
            if (removed != null) removed(this, known.Match);
        }

        private void Expire(object state)
        {
            List<string> expired = new List<string>();
            lock (devices)
                foreach (KeyValuePair<string, Known> k in devices)
                    if (k.Value.Expires < DateTime.UtcNow) expired.Add(k.Key);
            foreach (string uuid in expired) Remove(uuid);
        }
    }
}
