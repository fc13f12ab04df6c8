// AccessControllers: a plain stand-in for the door-access controllers that 038 BeltaLin finds and
// commands over UPnP (devices outside the project). One AccessController is one device, model "400"
// (device type Basic:1, door units with two readers each) or model "200" (device type BinaryLight:1,
// eight reader slots). It announces itself over SSDP on the loopback interface (answers M-SEARCH,
// says ssdp:byebye at Dispose), serves its description, its SCPD and SOAP answers on
// 127.0.0.1, keeps the readers' modes that the door commands set, checks the user and password it was
// started with, and sends the evented variables allDoorUnitAndReaderStates and event to its GENA
// subscribers when a test or example calls SendEvent.
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security;
using System.Text;
using System.Threading;
using System.Xml;

namespace AccessControllers
{
    public class AccessController : IDisposable
    {
        public const string ServiceType = "urn:schemas-upnp-org:service:AccessControl:1";
        private static readonly IPEndPoint Group = new IPEndPoint(IPAddress.Parse("239.255.255.250"), 1900);

        public class Reader
        {
            public string Name, Mode;
            public bool Online;
            /// <summary>What a model 400 answers for the reader's last access (set by a test or example).</summary>
            public string LastAccess = "";
        }

        public readonly string Model, Serial, User, Password, DeviceType, Udn;
        public string FriendlyName;
        /// <summary>When set, the SCPD is answered with an empty body, as a model 200 sometimes does.</summary>
        public bool EmptyScpd;
        /// <summary>The readers by absolute index (for a 400: door unit * 2 + reader).</summary>
        public readonly List<Reader> Readers = new List<Reader>();
        public readonly int Port;

        private readonly HttpListener http = new HttpListener();
        private readonly UdpClient ssdp;
        private readonly Dictionary<string, Uri> subscribers = new Dictionary<string, Uri>();
        private readonly Dictionary<string, string[][]> actions = new Dictionary<string, string[][]>();
        private int seq;
        private bool stopped;

        /// <summary>Starts a controller of model "200" or "400" on a free port of 127.0.0.1 and announces it.</summary>
        public AccessController(string model, string serial, string user, string password)
        {
            Model = model;
            Serial = serial;
            User = user;
            Password = password;
            Udn = "uuid:" + Guid.NewGuid();
            DeviceType = model == "200" ? "urn:schemas-upnp-org:device:BinaryLight:1" : "urn:schemas-upnp-org:device:Basic:1";
            FriendlyName = "Door controller " + model + " (" + serial + ")";
            string[] login = { "user", "password" };
            if (model == "200")
            {
                string[] names = { "Entry", "Exit", "Store", "Lab", "Dock", "Roof", "Side", "Yard" };
                for (int i = 0; i < 8; i++) Readers.Add(new Reader { Name = names[i], Mode = i == 1 ? "OPEN" : "CARD", Online = i < 3 });
                actions["getAllReaderInfo"] = new[] { new string[0], Infos(8) };
                foreach (string a in new[] { "openDoor", "openDoorSteady", "closeDoorSteady", "resetDoorSteady" })
                    actions[a] = new[] { new[] { "user", "password", "doorNumber" }, new[] { "return" } };
                foreach (string a in new[] { "openAllDoors", "openAllDoorsSteady", "closeAllDoorsSteady", "resetAllDoorsSteady" })
                    actions[a] = new[] { login, new[] { "return" } };
            }
            else
            {
                Readers.Add(new Reader { Name = "Front", Mode = "EFFECTIVE_MODE_NORMAL", Online = true });
                Readers.Add(new Reader { Name = "Back", Mode = "EFFECTIVE_MODE_OPEN", Online = true });
                Readers.Add(new Reader { Name = "Garage", Mode = "EFFECTIVE_MODE_CLOSED", Online = true });
                Readers.Add(new Reader { Name = "Cellar", Mode = "EFFECTIVE_MODE_NORMAL", Online = false });
                string[] channel = { "user", "password", "channelNumber" };
                string[] door = { "user", "password", "channelNumber", "doorUnitNumber", "doorNumber" };
                actions["getAllDoorUnitInfo"] = new[] { channel, new[] { "return" }.Concat(Infos(8)).ToArray() };
                actions["getReaderInfo"] = new[] { new[] { "user", "password", "channelNumber", "doorUnitNumber" }, new[] { "return", "info0", "info1" } };
                actions["getReaderLastAccessInfo"] = actions["getReaderInfo"];
                foreach (string a in new[] { "openDoor", "openDoorSteady", "closeDoorSteady", "resetDoorSteady" })
                    actions[a] = new[] { door, new[] { "return" } };
                foreach (string a in new[] { "openAllDoors", "openAllDoorsSteady", "closeAllDoorsSteady", "resetAllDoorsSteady" })
                    actions[a] = new[] { channel, new[] { "return" } };
            }

            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            http.Prefixes.Add("http://127.0.0.1:" + Port + "/");
            http.Start();
            new Thread(Serve) { IsBackground = true }.Start();

            // This stub never sends ssdp:alive, either at start or later. A UPnP device announces
            // itself when it joins and again before its max-age runs out, but here a control point
            // finds the controller only by searching.
            ssdp = new UdpClient { ExclusiveAddressUse = false };
            ssdp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            ssdp.Client.Bind(new IPEndPoint(IPAddress.Any, Group.Port));
            ssdp.JoinMulticastGroup(Group.Address, IPAddress.Loopback);
            ssdp.Client.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, IPAddress.Loopback.GetAddressBytes());
            new Thread(Announce) { IsBackground = true }.Start();
        }

        public string Location
        {
            get { return "http://127.0.0.1:" + Port + "/description.xml"; }
        }

        public int Subscribers
        {
            get { lock (subscribers) return subscribers.Count; }
        }

        /// <summary>Sends the evented state variable (allDoorUnitAndReaderStates or event) to every subscriber;
        /// returns how many took it.</summary>
        public int SendEvent(string variable, string value)
        {
            string body = "<?xml version=\"1.0\"?><e:propertyset xmlns:e=\"urn:schemas-upnp-org:event-1-0\"><e:property><" + variable + ">"
                + SecurityElement.Escape(value) + "</" + variable + "></e:property></e:propertyset>";
            byte[] content = Encoding.UTF8.GetBytes(body);
            int delivered = 0;
            List<KeyValuePair<string, Uri>> list;
            lock (subscribers) list = new List<KeyValuePair<string, Uri>>(subscribers);
            foreach (KeyValuePair<string, Uri> s in list)
            {
                try
                {
                    using (TcpClient tcp = new TcpClient(s.Value.Host, s.Value.Port))
                    {
                        NetworkStream stream = tcp.GetStream();
                        byte[] head = Encoding.ASCII.GetBytes("NOTIFY " + s.Value.PathAndQuery + " HTTP/1.1\r\nHOST: " + s.Value.Authority
                            + "\r\nCONTENT-TYPE: text/xml; charset=\"utf-8\"\r\nNT: upnp:event\r\nNTS: upnp:propchange\r\nSID: " + s.Key
                            + "\r\nSEQ: " + Interlocked.Increment(ref seq) + "\r\nCONTENT-LENGTH: " + content.Length + "\r\nCONNECTION: close\r\n\r\n");
                        stream.Write(head, 0, head.Length);
                        stream.Write(content, 0, content.Length);
                        if (new StreamReader(stream).ReadLine().Contains(" 200")) delivered++;
                    }
                }
                catch (Exception) { }
            }
            return delivered;
        }

        /// <summary>Says ssdp:byebye and stops answering.</summary>
        public void Dispose()
        {
            if (stopped) return;
            stopped = true;
            Notify("ssdp:byebye");
            ssdp.Close();
            http.Close();
        }

        private static string[] Infos(int n)
        {
            string[] infos = new string[n];
            for (int i = 0; i < n; i++) infos[i] = "info" + i;
            return infos;
        }

        private void Notify(string nts)
        {
            byte[] msg = Encoding.ASCII.GetBytes("NOTIFY * HTTP/1.1\r\nHOST: 239.255.255.250:1900\r\nCACHE-CONTROL: max-age=1800\r\nLOCATION: " + Location
                + "\r\nNT: " + DeviceType + "\r\nNTS: " + nts + "\r\nUSN: " + Udn + "::" + DeviceType + "\r\n\r\n");
            ssdp.Send(msg, msg.Length, Group);
        }

        /// <summary>Answers M-SEARCH for ssdp:all, upnp:rootdevice, its UDN or its device type.</summary>
        private void Announce()
        {
            IPEndPoint from = new IPEndPoint(IPAddress.Any, 0);
            while (true)
            {
                string msg;
                try
                {
                    msg = Encoding.ASCII.GetString(ssdp.Receive(ref from));
                }
                catch (Exception) { return; }
                if (!msg.StartsWith("M-SEARCH")) continue;
                string st = null;
                foreach (string line in msg.Split(new[] { "\r\n" }, StringSplitOptions.None))
                    if (line.StartsWith("ST:", StringComparison.OrdinalIgnoreCase)) st = line.Substring(3).Trim();
                // ssdp:all gets a single reply, for the device type, and every reply is sent at
                // once. A UPnP device answers ssdp:all once each for the root device, its UDN, its
                // type and each service, after a random delay of up to MX seconds.
                if (st == "ssdp:all") st = DeviceType;
                if (st != "upnp:rootdevice" && st != Udn && st != DeviceType) continue;
                byte[] reply = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nCACHE-CONTROL: max-age=1800\r\nEXT:\r\nLOCATION: " + Location
                    + "\r\nSERVER: stand-in UPnP/1.0\r\nST: " + st + "\r\nUSN: " + Udn + (st == Udn ? "" : "::" + st) + "\r\n\r\n");
                try
                {
                    ssdp.Send(reply, reply.Length, from);
                }
                catch (Exception) { return; }
            }
        }

        private void Serve()
        {
            while (true)
            {
                HttpListenerContext c;
                try
                {
                    c = http.GetContext();
                }
                catch (Exception) { return; }
                try
                {
                    Handle(c);
                }
                catch (Exception e)
                {
                    Reply(c, 500, e.Message);
                }
            }
        }

        private void Handle(HttpListenerContext c)
        {
            string path = c.Request.Url.AbsolutePath;
            string method = c.Request.HttpMethod;
            if (method == "GET" && path == "/description.xml") Reply(c, 200, Description());
            else if (method == "GET" && path == "/scpd.xml") Reply(c, 200, EmptyScpd ? "" : Scpd());
            else if (method == "POST" && path == "/control") Control(c);
            else if (method == "SUBSCRIBE" && path == "/event")
            {
                string sid = c.Request.Headers["SID"], callback = c.Request.Headers["CALLBACK"];
                lock (subscribers)
                {
                    // A new subscription gets no initial event here, whereas a UPnP device sends
                    // every evented variable with SEQ 0 right after accepting a SUBSCRIBE.
                    if (sid == null && callback != null)
                        subscribers[sid = "uuid:" + Guid.NewGuid()] = new Uri(callback.Trim('<', '>', ' '));
                    else if (sid == null || !subscribers.ContainsKey(sid))
                    {
                        Reply(c, 412, "");
                        return;
                    }
                }
                c.Response.Headers["SID"] = sid;
                // The timeout is only echoed, so subscriptions never expire in this stub; a UPnP
                // device drops a subscription that is not renewed in time.
                c.Response.Headers["TIMEOUT"] = c.Request.Headers["TIMEOUT"] ?? "Second-1800";
                Reply(c, 200, "");
            }
            else if (method == "UNSUBSCRIBE" && path == "/event")
            {
                // An unknown or missing SID still gets 200 here, where a UPnP device answers 412
                // Precondition Failed.
                lock (subscribers) subscribers.Remove(c.Request.Headers["SID"] ?? "");
                Reply(c, 200, "");
            }
            else Reply(c, 404, "");
        }

        private static void Reply(HttpListenerContext c, int status, string body)
        {
            byte[] data = Encoding.UTF8.GetBytes(body);
            c.Response.StatusCode = status;
            c.Response.ContentType = "text/xml; charset=\"utf-8\"";
            c.Response.ContentLength64 = data.Length;
            c.Response.OutputStream.Write(data, 0, data.Length);
            c.Response.Close();
        }

        private string Description()
        {
            return "<?xml version=\"1.0\"?><root xmlns=\"urn:schemas-upnp-org:device-1-0\"><specVersion><major>1</major><minor>0</minor></specVersion><device>"
                + "<deviceType>" + DeviceType + "</deviceType><friendlyName>" + SecurityElement.Escape(FriendlyName) + "</friendlyName>"
                + "<manufacturer>stand-in</manufacturer><modelDescription>Door access controller (stand-in)</modelDescription>"
                + "<modelName>Access controller</modelName><modelNumber>" + Model + "</modelNumber><serialNumber>" + Serial + "</serialNumber>"
                + "<UDN>" + Udn + "</UDN><serviceList><service><serviceType>" + ServiceType + "</serviceType>"
                + "<serviceId>urn:upnp-org:serviceId:AccessControl</serviceId><SCPDURL>/scpd.xml</SCPDURL><controlURL>/control</controlURL>"
                + "<eventSubURL>/event</eventSubURL></service></serviceList></device></root>";
        }

        /// <summary>The service description: the actions this controller answers, one string state variable per
        /// argument name, and the two evented variables.</summary>
        private string Scpd()
        {
            StringBuilder s = new StringBuilder("<?xml version=\"1.0\"?><scpd xmlns=\"urn:schemas-upnp-org:service-1-0\"><specVersion><major>1</major><minor>0</minor></specVersion><actionList>");
            SortedSet<string> variables = new SortedSet<string>();
            foreach (KeyValuePair<string, string[][]> a in actions)
            {
                s.Append("<action><name>").Append(a.Key).Append("</name><argumentList>");
                for (int dir = 0; dir < 2; dir++)
                    foreach (string arg in a.Value[dir])
                    {
                        s.Append("<argument><name>").Append(arg).Append("</name><direction>").Append(dir == 0 ? "in" : "out")
                            .Append("</direction><relatedStateVariable>").Append(arg).Append("</relatedStateVariable></argument>");
                        variables.Add(arg);
                    }
                s.Append("</argumentList></action>");
            }
            s.Append("</actionList><serviceStateTable>");
            foreach (string v in variables)
                s.Append("<stateVariable sendEvents=\"no\"><name>").Append(v).Append("</name><dataType>string</dataType></stateVariable>");
            foreach (string v in new[] { "allDoorUnitAndReaderStates", "event" })
                s.Append("<stateVariable sendEvents=\"yes\"><name>").Append(v).Append("</name><dataType>string</dataType></stateVariable>");
            return s.Append("</serviceStateTable></scpd>").ToString();
        }

        private void Control(HttpListenerContext c)
        {
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.Load(c.Request.InputStream);
            XmlElement call = (XmlElement)doc.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0].FirstChild;
            Dictionary<string, string> input = new Dictionary<string, string>();
            foreach (XmlNode n in call.ChildNodes) input[n.LocalName] = n.InnerText;
            if (!actions.ContainsKey(call.LocalName))
            {
                Reply(c, 500, "<?xml version=\"1.0\"?><s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body><s:Fault><faultcode>s:Client</faultcode>"
                    + "<faultstring>UPnPError</faultstring><detail><UPnPError xmlns=\"urn:schemas-upnp-org:control-1-0\"><errorCode>401</errorCode>"
                    + "<errorDescription>Invalid Action</errorDescription></UPnPError></detail></s:Fault></s:Body></s:Envelope>");
                return;
            }
            Dictionary<string, string> output;
            lock (Readers) output = Model == "200" ? Answer200(call.LocalName, input) : Answer400(call.LocalName, input);
            StringBuilder s = new StringBuilder("<?xml version=\"1.0\"?><s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\" s:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\"><s:Body>");
            s.Append("<u:").Append(call.LocalName).Append("Response xmlns:u=\"").Append(ServiceType).Append("\">");
            foreach (string arg in actions[call.LocalName][1])
                s.Append('<').Append(arg).Append('>').Append(SecurityElement.Escape(output[arg])).Append("</").Append(arg).Append('>');
            Reply(c, 200, s.Append("</u:").Append(call.LocalName).Append("Response></s:Body></s:Envelope>").ToString());
        }

        private static string Get(Dictionary<string, string> input, string name)
        {
            string v;
            return input.TryGetValue(name, out v) ? v : "";
        }

        /// <summary>Model 200: readers as "name,mode,status"; door commands answer "true" or "false".</summary>
        private Dictionary<string, string> Answer200(string action, Dictionary<string, string> input)
        {
            Dictionary<string, string> output = new Dictionary<string, string>();
            if (action == "getAllReaderInfo")
            {
                for (int i = 0; i < Readers.Count; i++)
                    output["info" + i] = Readers[i].Name + "," + Readers[i].Mode + "," + (Readers[i].Online ? "online" : "offline");
                return output;
            }
            bool ok = Get(input, "user") == User && Get(input, "password") == Password;
            string mode = action.StartsWith("open") && action.EndsWith("Steady") ? "OPEN" : action.StartsWith("close") ? "EXTERNAL CLOSE" : "CARD";
            int door;
            List<Reader> targets = new List<Reader>();
            if (action.Contains("All")) targets = Readers.FindAll(r => r.Online);
            else if (int.TryParse(Get(input, "doorNumber"), out door) && door >= 0 && door < Readers.Count && Readers[door].Online) targets.Add(Readers[door]);
            ok = ok && targets.Count > 0;
            if (ok) foreach (Reader r in targets) r.Mode = mode;
            output["return"] = ok ? "true" : "false";
            return output;
        }

        /// <summary>Model 400: "OK" plus door-unit and reader infos (and the readers' last access); door commands answer the controller's status text.</summary>
        private Dictionary<string, string> Answer400(string action, Dictionary<string, string> input)
        {
            Dictionary<string, string> output = new Dictionary<string, string>();
            int units = (Readers.Count + 1) / 2, unit, door;
            string status = null;
            if (Get(input, "user") != User || Get(input, "password") != Password) status = "AUTHENTICATION ERROR";
            else if (Get(input, "channelNumber") != "0") status = "WRONG CHANNEL";
            if (action == "getAllDoorUnitInfo")
            {
                for (int i = 0; i < 8; i++) output["info" + i] = status == null && i < units ? "DU" + i + ",RUNNING" : "NOT AVAILABLE";
                output["return"] = status ?? "OK";
                return output;
            }
            bool oneUnit = input.ContainsKey("doorUnitNumber");
            if (status == null && oneUnit && !(int.TryParse(Get(input, "doorUnitNumber"), out unit) && unit >= 0 && unit < units)) status = "DU IS NOT AVAILABLE";
            int.TryParse(Get(input, "doorUnitNumber"), out unit);
            if (action == "getReaderInfo" || action == "getReaderLastAccessInfo")
            {
                for (int r = 0; r < 2; r++)
                {
                    Reader reader = status == null && 2 * unit + r < Readers.Count ? Readers[2 * unit + r] : null;
                    output["info" + r] = reader == null ? "" : action == "getReaderLastAccessInfo" ? reader.LastAccess
                        : reader.Name + "," + (reader.Online ? "RUNNING" : "STOPPED") + "," + reader.Mode;
                }
                output["return"] = status ?? "OK";
                return output;
            }
            List<Reader> targets = Readers.FindAll(r => r.Online);
            if (status == null && input.ContainsKey("doorNumber"))
            {
                targets.Clear();
                if (int.TryParse(Get(input, "doorNumber"), out door) && (door == 0 || door == 1) && 2 * unit + door < Readers.Count && Readers[2 * unit + door].Online)
                    targets.Add(Readers[2 * unit + door]);
                else status = "CONTROL POINT IS NOT DEFINED";
            }
            string mode = action.StartsWith("open") && action.EndsWith("Steady") ? "EFFECTIVE_MODE_OPEN" : action.StartsWith("close") ? "EFFECTIVE_MODE_CLOSED" : "EFFECTIVE_MODE_NORMAL";
            if (status == null) foreach (Reader r in targets) r.Mode = mode;
            output["return"] = status ?? (action == "openDoor" || action == "openAllDoors" ? "OPENTIME 5" : "SET EFFECTIVE MODE " + mode.Substring(15));
            return output;
        }
    }
}
