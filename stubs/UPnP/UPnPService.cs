// Part of the UPnP stand-in (see UPnPSmartControlPoint.cs): a service of a discovered device, its
// actions and state variables from the SCPD, SOAP actions (sync and async, out-arguments written back
// into the UPnPArgument array) and GENA event subscription (NOTIFY updates the state variables).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Security;
using System.Text;
using System.Threading;
using System.Xml;

namespace Intel.UPNP
{
    /// <summary>
    /// Actions and state variables fill from an SCPD by element local name, keeping only the first
    /// entry of each name, and lookups copy or search those lists under a lock. InvokeSync builds a
    /// SOAP envelope that leaves out arguments the action declares as out, and posts it to
    /// ControlURL. It turns transport, XML or non-200 failures into UPnPInvokeException, copies
    /// each response element's text, as a string, into the argument of that name, and returns null.
    /// Subscribe stores the SID and renews every Timeout×500 ms, so 300 s gives 150 s. OnNotify
    /// sets variables by name.
    /// </summary>
    public class UPnPArgument
    {
        public string Name;
        public object DataValue;
        public string Direction = "in";
        public string RelatedStateVariable;

        public UPnPArgument(string name, object value)
        {
            Name = name;
            DataValue = value;
        }
    }

    public class UPnPAction
    {
        public string Name;
        public readonly List<UPnPArgument> Arguments = new List<UPnPArgument>();
    }

    public class UPnPStateVariable
    {
        public delegate void ModifiedHandler(UPnPStateVariable sender, object NewValue);
        public event ModifiedHandler OnModified;
        public string Name;
        public bool SendEvent;
        public object Value;

        internal void Set(object value)
        {
            Value = value;
            ModifiedHandler handler = OnModified;
            if (handler != null) handler(this, value);
        }
    }

    public class UPnPInvokeException : Exception
    {
        public readonly string MethodName;
        public readonly UPnPArgument[] Arguments;

        public UPnPInvokeException(string methodName, UPnPArgument[] args, string message) : base(message)
        {
            MethodName = methodName;
            Arguments = args;
        }
    }

    public class UPnPService
    {
        public delegate void UPnPEventSubscribeHandler(UPnPService sender, bool SubscribeOK);
        public delegate void UPnPEventHandler(UPnPService sender, long SEQ);
        public delegate void UPnPServiceInvokeHandler(UPnPService sender, string MethodName, UPnPArgument[] Args, object ReturnValue, object Tag);
        public delegate void UPnPServiceInvokeErrorHandler(UPnPService sender, string MethodName, UPnPArgument[] Args, UPnPInvokeException e, object Tag);

        public event UPnPEventSubscribeHandler OnSubscribe;

        public UPnPDevice ParentDevice;
        public string ServiceURN = "";
        public string ServiceID = "";
        internal Uri ControlURL, EventURL;

        private readonly List<UPnPAction> actions = new List<UPnPAction>();
        private readonly List<UPnPStateVariable> variables = new List<UPnPStateVariable>();
        private string sid;
        private Timer renewal;

        /// <summary>The version is the last part of the service type, e.g. "1" for "...:AccessControl:1".</summary>
        public string Version
        {
            get { return ServiceURN.Substring(ServiceURN.LastIndexOf(':') + 1); }
        }

        public IList Actions
        {
            get { lock (actions) return actions.ToArray(); }
        }

        public UPnPAction[] GetActions() { lock (actions) return actions.ToArray(); }

        public UPnPStateVariable[] GetStateVariables() { lock (variables) return variables.ToArray(); }

        public UPnPAction GetAction(string name)
        {
            lock (actions) return actions.Find(a => a.Name == name);
        }

        public UPnPStateVariable GetStateVariableObject(string name)
        {
            lock (variables) return variables.Find(v => v.Name == name);
        }

        public object GetStateVariable(string name)
        {
            UPnPStateVariable v = GetStateVariableObject(name);
            return v == null ? null : v.Value;
        }

        public void AddStateVariable(UPnPStateVariable v)
        {
            lock (variables) if (!variables.Exists(x => x.Name == v.Name)) variables.Add(v);
        }

        public void AddMethod(UPnPAction a)
        {
            lock (actions) if (!actions.Exists(x => x.Name == a.Name)) actions.Add(a);
        }

        /// <summary>A value of the given type from its text; no text gives the type's empty value ("" for a string).</summary>
        public static object CreateObjectInstance(Type t, string val)
        {
            if (val == null) return t == typeof(string) ? "" : (t.IsValueType ? Activator.CreateInstance(t) : null);
            return Convert.ChangeType(val, t, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>A service from a service description (SCPD) document.</summary>
        public static UPnPService FromSCPD(string scpd)
        {
            UPnPService s = new UPnPService();
            s.LoadSCPD(scpd);
            return s;
        }

        internal void LoadSCPD(string scpd)
        {
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(scpd);
            foreach (XmlElement v in Xml.All(doc.DocumentElement, "serviceStateTable", "stateVariable"))
                AddStateVariable(new UPnPStateVariable { Name = Xml.Text(v, "name"), SendEvent = v.GetAttribute("sendEvents") == "yes" });
            foreach (XmlElement a in Xml.All(doc.DocumentElement, "actionList", "action"))
            {
                UPnPAction action = new UPnPAction { Name = Xml.Text(a, "name") };
                foreach (XmlElement arg in Xml.All(a, "argumentList", "argument"))
                    action.Arguments.Add(new UPnPArgument(Xml.Text(arg, "name"), null) { Direction = Xml.Text(arg, "direction"), RelatedStateVariable = Xml.Text(arg, "relatedStateVariable") });
                AddMethod(action);
            }
        }

        /// <summary>Sends the action as a SOAP request and writes the returned out-arguments into Args by name.</summary>
        public object InvokeSync(string MethodName, UPnPArgument[] Args)
        {
            UPnPAction action = GetAction(MethodName);
            StringBuilder body = new StringBuilder();
            body.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?><s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\" s:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\"><s:Body>");
            body.Append("<u:").Append(MethodName).Append(" xmlns:u=\"").Append(ServiceURN).Append("\">");
            foreach (UPnPArgument arg in Args)
            {
                UPnPArgument declared = action == null ? null : action.Arguments.Find(x => x.Name == arg.Name);
                if (declared != null && declared.Direction == "out") continue;
                body.Append('<').Append(arg.Name).Append('>').Append(SecurityElement.Escape(Convert.ToString(arg.DataValue, System.Globalization.CultureInfo.InvariantCulture)))
                    .Append("</").Append(arg.Name).Append('>');
            }
            body.Append("</u:").Append(MethodName).Append("></s:Body></s:Envelope>");

            HttpReply reply;
            try
            {
                reply = Http.Request("POST", ControlURL, body.ToString(), "CONTENT-TYPE: text/xml; charset=\"utf-8\"",
                    "SOAPACTION: \"" + ServiceURN + "#" + MethodName + "\"");
            }
            catch (Exception e)
            {
                throw new UPnPInvokeException(MethodName, Args, e.Message);
            }
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            try
            {
                doc.LoadXml(reply.Body);
            }
            catch (XmlException e)
            {
                throw new UPnPInvokeException(MethodName, Args, "HTTP " + reply.Status + ": " + e.Message);
            }
            if (reply.Status != 200)
            {
                XmlNodeList code = doc.GetElementsByTagName("errorCode", "urn:schemas-upnp-org:control-1-0");
                XmlNodeList text = doc.GetElementsByTagName("errorDescription", "urn:schemas-upnp-org:control-1-0");
                throw new UPnPInvokeException(MethodName, Args, "HTTP " + reply.Status + (code.Count > 0 ? " UPnP error " + code[0].InnerText : "")
                    + (text.Count > 0 ? ": " + text[0].InnerText : ""));
            }
            XmlNodeList responses = doc.GetElementsByTagName(MethodName + "Response", ServiceURN);
            if (responses.Count == 0) throw new UPnPInvokeException(MethodName, Args, "no " + MethodName + "Response in the answer");
            foreach (XmlNode node in responses[0].ChildNodes)
            {
                UPnPArgument arg = Array.Find(Args, x => x.Name == node.LocalName);
                if (node is XmlElement && arg != null) arg.DataValue = node.InnerText;
            }
            return null;
        }

        /// <summary>Runs InvokeSync on a pool thread and reports to OnResult or OnError with Tag.</summary>
        public void InvokeAsync(string MethodName, UPnPArgument[] Args, object Tag, UPnPServiceInvokeHandler OnResult, UPnPServiceInvokeErrorHandler OnError)
        {
            ThreadPool.QueueUserWorkItem(delegate
            {
                object result;
                try
                {
                    result = InvokeSync(MethodName, Args);
                }
                catch (UPnPInvokeException e)
                {
                    if (OnError != null) OnError(this, MethodName, Args, e, Tag);
                    return;
                }
                if (OnResult != null) OnResult(this, MethodName, Args, result, Tag);
            });
        }

        /// <summary>GENA SUBSCRIBE to the service's events; NOTIFY messages then update the evented state variables.
        /// The result goes to OnSubscribe and CB; the subscription is renewed at half its timeout.</summary>
        public void Subscribe(int Timeout, UPnPEventSubscribeHandler CB)
        {
            ThreadPool.QueueUserWorkItem(delegate
            {
                bool ok = false;
                try
                {
                    HttpReply reply = Http.Request("SUBSCRIBE", EventURL, null, "CALLBACK: <" + EventListener.Register(this) + ">", "NT: upnp:event", "TIMEOUT: Second-" + Timeout);
                    ok = reply.Status == 200 && reply.Headers.TryGetValue("SID", out sid);
                }
                catch (Exception) { }
                if (ok)
                {
                    if (renewal != null) renewal.Dispose();
                    int period = Math.Max(Timeout, 2) * 500;
                    renewal = new Timer(Renew, Timeout, period, period);
                }
                UPnPEventSubscribeHandler handler = OnSubscribe;
                if (handler != null) handler(this, ok);
                if (CB != null) CB(this, ok);
            });
        }

        private void Renew(object timeout)
        {
            try
            {
                Http.Request("SUBSCRIBE", EventURL, null, "SID: " + sid, "TIMEOUT: Second-" + timeout);
            }
            catch (Exception) { }
        }

        public void UnSubscribe(UPnPEventHandler cb)
        {
            if (renewal != null) renewal.Dispose();
            renewal = null;
            EventListener.Unregister(this);
            if (sid == null) return;
            try
            {
                Http.Request("UNSUBSCRIBE", EventURL, null, "SID: " + sid);
            }
            catch (Exception) { }
            sid = null;
        }

        /// <summary>A GENA property set: each property sets its state variable and fires its OnModified.</summary>
        internal void OnNotify(string propertySet)
        {
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(propertySet);
            foreach (XmlElement property in doc.GetElementsByTagName("property", "urn:schemas-upnp-org:event-1-0"))
                foreach (XmlNode value in property.ChildNodes)
                {
                    UPnPStateVariable v = value is XmlElement ? GetStateVariableObject(value.LocalName) : null;
                    if (v != null) v.Set(value.InnerText);
                }
        }
    }

    internal static class Xml
    {
        /// <summary>The elements named child under the element named list under parent (any namespace).</summary>
        public static IEnumerable<XmlElement> All(XmlElement parent, string list, string child)
        {
            foreach (XmlNode l in parent.ChildNodes)
                if (l is XmlElement && l.LocalName == list)
                    foreach (XmlNode c in l.ChildNodes)
                        if (c is XmlElement && c.LocalName == child) yield return (XmlElement)c;
        }

        public static string Text(XmlElement parent, string name)
        {
            foreach (XmlNode n in parent.ChildNodes)
                if (n is XmlElement && n.LocalName == name) return n.InnerText.Trim();
            return null;
        }
    }
}
