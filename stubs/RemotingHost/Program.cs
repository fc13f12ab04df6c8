// Stand-in (not the product's code): a .NET Remoting host on 127.0.0.1 publishing RemoteDbManager and
// RemoteServerManager over TCP, in place of the database/server service that LocalManager connects to.
// Start: mono RemotingHost.exe <port> [cardId=cardHolder ...]
using System;
using System.Collections;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;
using System.Threading;

namespace RemotingHost
{
    public class Host : IDisposable
    {
        private readonly TcpChannel channel;
        public readonly RemoteDbManager Db = new RemoteDbManager();
        public readonly RemoteServerManager Server = new RemoteServerManager();

        private Host(int port)
        {
            IDictionary props = new Hashtable();
            props["name"] = "RemotingHost" + port;
            props["port"] = port;
            props["bindTo"] = "127.0.0.1";
            props["machineName"] = "127.0.0.1";
            BinaryServerFormatterSinkProvider serverProv = new BinaryServerFormatterSinkProvider();
            serverProv.TypeFilterLevel = TypeFilterLevel.Full;
            channel = new TcpChannel(props, new BinaryClientFormatterSinkProvider(), serverProv);
            ChannelServices.RegisterChannel(channel, false);
            RemotingServices.Marshal(Db, "RemoteDbManager");
            RemotingServices.Marshal(Server, "RemoteServerManager");
        }

        /// <summary>Publishes both services on 127.0.0.1:port.</summary>
        public static Host Start(int port)
        {
            return new Host(port);
        }

        public void Dispose()
        {
            RemotingServices.Disconnect(Db);
            RemotingServices.Disconnect(Server);
            channel.StopListening(null);
            ChannelServices.UnregisterChannel(channel);
        }

        public static void Main(string[] args)
        {
            if (args.Length == 0)
            {
                Console.WriteLine("usage: RemotingHost.exe <port> [cardId=cardHolder ...]");
                return;
            }
            Host host = Start(int.Parse(args[0]));
            for (int i = 1; i < args.Length; i++)
            {
                string[] card = args[i].Split(new[] { '=' }, 2);
                host.Db.addAccessCard(card[0], card.Length > 1 ? card[1] : "");
            }
            Console.WriteLine("RemotingHost: tcp://127.0.0.1:" + args[0] + "/RemoteDbManager and /RemoteServerManager");
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
