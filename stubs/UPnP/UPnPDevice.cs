// Part of the UPnP stand-in (see UPnPSmartControlPoint.cs): a device read from its description
// document, with its services (their SCPDs fetched) and embedded devices.
using System;
using System.Collections.Generic;
using System.Xml;

namespace Intel.UPNP
{
    public class UPnPDevice
    {
        /// <summary>The base of the device's URLs: the description's URLBase, else its location; Authority is host:port.</summary>
        public Uri BaseURL;
        public string DeviceURN, FriendlyName, Manufacturer, ModelName, ModelNumber, ModelDescription, SerialNumber, UniqueDeviceName;
        public UPnPService[] Services = new UPnPService[0];
        public UPnPDevice[] EmbeddedDevices = new UPnPDevice[0];

        public UPnPDevice ParentDevice { get; internal set; }

        /// <summary>The services whose type starts with the given URN (e.g. a type without its version).</summary>
        public UPnPService[] GetServices(string urn)
        {
            return Array.FindAll(Services, s => s.ServiceURN.StartsWith(urn, StringComparison.Ordinal));
        }

        /// <summary>Fetches the description at location and the SCPD of every service in it.</summary>
        internal static UPnPDevice Fetch(Uri location)
        {
            HttpReply reply = Http.Request("GET", location, null);
            if (reply.Status != 200) throw new InvalidOperationException("HTTP " + reply.Status + " for " + location);
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(reply.Body);
            string urlBase = Xml.Text(doc.DocumentElement, "URLBase");
            Uri baseUrl = new Uri(string.IsNullOrEmpty(urlBase) ? location.GetLeftPart(UriPartial.Authority) + "/" : urlBase);
            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
                if (n is XmlElement && n.LocalName == "device") return Read((XmlElement)n, baseUrl, null);
            throw new InvalidOperationException("no device in the description at " + location);
        }

        private static UPnPDevice Read(XmlElement e, Uri baseUrl, UPnPDevice parent)
        {
            UPnPDevice d = new UPnPDevice
            {
                BaseURL = baseUrl, ParentDevice = parent, DeviceURN = Xml.Text(e, "deviceType"), FriendlyName = Xml.Text(e, "friendlyName"),
                Manufacturer = Xml.Text(e, "manufacturer"), ModelName = Xml.Text(e, "modelName"), ModelNumber = Xml.Text(e, "modelNumber"),
                ModelDescription = Xml.Text(e, "modelDescription"), SerialNumber = Xml.Text(e, "serialNumber"), UniqueDeviceName = Xml.Text(e, "UDN")
            };
            List<UPnPService> services = new List<UPnPService>();
            foreach (XmlElement s in Xml.All(e, "serviceList", "service"))
            {
                UPnPService service = new UPnPService
                {
                    ParentDevice = d, ServiceURN = Xml.Text(s, "serviceType"), ServiceID = Xml.Text(s, "serviceId"),
                    ControlURL = new Uri(baseUrl, Xml.Text(s, "controlURL")), EventURL = new Uri(baseUrl, Xml.Text(s, "eventSubURL"))
                };
                HttpReply scpd = Http.Request("GET", new Uri(baseUrl, Xml.Text(s, "SCPDURL")), null);
                if (scpd.Status == 200 && scpd.Body.Length > 0) service.LoadSCPD(scpd.Body);
                services.Add(service);
            }
            d.Services = services.ToArray();
            List<UPnPDevice> embedded = new List<UPnPDevice>();
            foreach (XmlElement c in Xml.All(e, "deviceList", "device")) embedded.Add(Read(c, baseUrl, d));
            d.EmbeddedDevices = embedded.ToArray();
            return d;
        }

        /// <summary>This device or the first embedded one whose type is the given URN, any version.</summary>
        internal UPnPDevice Find(string urn)
        {
            string kind = urn.Substring(0, urn.LastIndexOf(':') + 1);
            if (DeviceURN != null && DeviceURN.StartsWith(kind, StringComparison.Ordinal)) return this;
            foreach (UPnPDevice c in EmbeddedDevices)
            {
                UPnPDevice found = c.Find(urn);
                if (found != null) return found;
            }
            return null;
        }
    }
}
