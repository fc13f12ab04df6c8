// Stand-in (not the product's code): the server service published as "RemoteServerManager" that
// Mivibex.Lib.LocalManager calls through IServerManager. It relays messages to the connected
// clients and, on init, connects to the database service named in a RemoteDbConnParam. Door
// commands are only recorded: the machines that the real server commands are not rebuilt.
using System;
using System.Collections.Generic;
using Mivibex.Lib;

namespace RemotingHost
{
    public class RemoteServerManager : MarshalByRefObject, IServerManager
    {
        private readonly Subscribers subscribers = new Subscribers();
        private readonly List<object> receivedMessages = new List<object>();
        private IDatabaseManager dbManager;
        private object accessMgrData;

        public override object InitializeLifetimeService()
        {
            return null;
        }

        public event MessageArrivedHandler MessageArrived
        {
            add { subscribers.Add(value); }
            remove { subscribers.Remove(value); }
        }

        /// <summary>The messages that clients sent to the server, oldest first.</summary>
        public List<object> ReceivedMessages
        {
            get { lock (receivedMessages) return new List<object>(receivedMessages); }
        }

        /// <summary>The database service that init connected to, or null.</summary>
        public IDatabaseManager DbManager
        {
            get { return dbManager; }
        }

        public void BroadCastMsg(object sender, object msg)
        {
            enumMsgType type = enumMsgType.APP_DATA;
            if (msg is string) type = enumMsgType.String;
            else if (msg is DeviceAlert) type = ((DeviceAlert)msg).bAcknowledged ? enumMsgType.AckDeviceAlert : enumMsgType.DeviceAlert;
            subscribers.Send(type, msg);
        }

        public void sendMsgToServer(object msg)
        {
            lock (receivedMessages) receivedMessages.Add(msg);
            Console.WriteLine("RemoteServerManager: message from a client: " + msg);
        }

        /// <summary>Connects to the database service that data (a RemoteDbConnParam) names.</summary>
        public void init(object data)
        {
            RemoteDbConnParam param = data as RemoteDbConnParam;
            if (param == null)
                throw new ArgumentException("init expects a RemoteDbConnParam", "data");
            IDatabaseManager db = (IDatabaseManager)Activator.GetObject(typeof(IDatabaseManager),
                "tcp://" + param.RemoteDbIP + ":" + param.RemoteDbPort + "/RemoteDbManager");
            if (!db.TestDbConnection())
                throw new InvalidOperationException("the database service does not answer");
            dbManager = db;
        }

        public void initAccessMgr(object data)
        {
            accessMgrData = data;
        }

        public void close()
        {
            dbManager = null;
            accessMgrData = null;
        }
    }

    /// <summary>The MessageArrived handlers of the connected clients; a client that no longer answers is dropped.</summary>
    internal class Subscribers
    {
        private readonly List<MessageArrivedHandler> handlers = new List<MessageArrivedHandler>();

        public void Add(MessageArrivedHandler handler)
        {
            lock (handlers) handlers.Add(handler);
        }

        public void Remove(MessageArrivedHandler handler)
        {
            lock (handlers) handlers.Remove(handler);
        }

        public void Send(enumMsgType type, object msg)
        {
            MessageArrivedHandler[] current;
            lock (handlers) current = handlers.ToArray();
            foreach (MessageArrivedHandler handler in current)
            {
                try
                {
                    handler(type, msg);
                }
                catch (Exception ex)
                {
                    Console.WriteLine("Dropping a client that did not take a message: " + ex.Message);
                    Remove(handler);
                }
            }
        }
    }
}
