using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using LorlaTra.CamData;
using Mivibex.Lib;
using RemotingHost;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>LocalManager against the RemotingHost stand-in, started on a free port of 127.0.0.1 for each test.</summary>
    public class LocalManagerTests : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so the port is chosen before the
        /// host starts on it.
        /// </summary>
        private readonly int port = freePort();
        private readonly Host host;
        private readonly LocalManager manager;
        /// <summary>
        /// Guarded by a lock, since the event can be raised away from the test's thread.
        /// </summary>
        private readonly List<KeyValuePair<enumMsgType, object>> messages = new List<KeyValuePair<enumMsgType, object>>();
        private static readonly DateTime T0 = new DateTime(2024, 5, 1, 10, 0, 0);

        public LocalManagerTests()
        {
            host = Host.Start(port);
            manager = new LocalManager("127.0.0.1", port, "127.0.0.1", port);
            manager.MessageArrived += (type, msg) => { lock (messages) messages.Add(new KeyValuePair<enumMsgType, object>(type, msg)); };
        }

        public void Dispose()
        {
            manager.dettachHandler();
            host.Dispose();
        }

        /// <summary>
        /// Binding to port 0 lets the system pick a free port. The listener is stopped at once, so
        /// the port is only known to be free at that moment.
        /// </summary>
        private static int freePort()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int free = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return free;
        }

        [Fact]
        public void InitConnectsTheServerToTheDatabaseAndCloseReleasesIt()
        {
            // The database parameters point at the same host. init sends exactly one APP_DATA
            // message and gives the server a DbManager, and close takes it away again.
            manager.init(new RemoteDbConnParam { RemoteDbIP = "127.0.0.1", RemoteDbPort = port });
            Assert.Equal(enumMsgType.APP_DATA, messages.Single().Key);
            Assert.NotNull(host.Server.DbManager);
            manager.close();
            Assert.Null(host.Server.DbManager);
        }

        [Fact]
        public void InitReportsNetAndAppErrorsAsMessages()
        {
            // Nothing listens on a fresh free port, which yields NET_ERROR. An argument that is
            // not a RemoteDbConnParam yields APP_ERROR. The messages arrive in the order of the
            // calls.
            manager.init(new RemoteDbConnParam { RemoteDbIP = "127.0.0.1", RemoteDbPort = freePort() });
            manager.init("not a connection parameter");
            Assert.Equal(new[] { enumMsgType.NET_ERROR, enumMsgType.APP_ERROR }, messages.Select(m => m.Key).ToArray());
        }

        [Fact]
        public void ConnectingToAServiceThatNeverAnswersThrowsSocketException()
        {
            // This listener accepts connections at the socket level but never answers, so the
            // LocalManager constructor must throw SocketException.
            TcpListener silent = new TcpListener(IPAddress.Loopback, 0);
            silent.Start();
            try
            {
                Assert.Throws<SocketException>(() => new LocalManager("127.0.0.1", ((IPEndPoint)silent.LocalEndpoint).Port, null, 0));
            }
            finally
            {
                silent.Stop();
            }
        }

        [Fact]
        public void EventSearchFiltersSortsAndKeepsMotionAndAckDetails()
        {
            manager.insertEventDetails("e1", 1, "10.0.0.5", T0.AddMinutes(2), "VZMD", "motion");
            manager.insertEventDetails("e2", 1, "10.0.0.5", T0.AddMinutes(1), "VZMD", "motion");
            // e3 belongs to camera 2, so the query for camera 1 leaves it out. The sorted list
            // puts e2 (minute 1) before e1 (minute 2).
            manager.insertEventDetails("e3", 2, "10.0.0.5", T0.AddMinutes(1), "VZMD", "other camera");

            List<VZAlert> found = manager.getEventsResultSortedList(
                new VZEventQuery("10.0.0.5", T0, T0.AddHours(1), new List<int> { 1 }, null, true));
            Assert.Equal(new[] { "e2", "e1" }, found.Select(a => a.getDbAlertId()));
            // With the flag false the stored-procedure query lists e1 first. With true, as at the
            // ack check below, e2 comes first.
            Assert.Equal(new[] { "e1", "e2" }, manager.getEventDetailsStoredProc(T0, T0.AddHours(1), false, 1, "10.0.0.5").Select(a => a.sDbAlertId));

            Assert.True(manager.editVZMDEvents(enumDbOperation.Insert, "e1", "zone 1"));
            int count = 0;
            // Only e1 has a VZMD detail row, so one alert comes back and the ref count is set to
            // 1.
            Assert.Equal("e1", manager.getVZMDDetails(new VZEventQuery("10.0.0.5", T0, T0.AddHours(1), null, null, true), ref count).Single().sDbAlertId);
            Assert.Equal(1, count);

            VZAlert alert = found[0];
            alert.setAcknowledged(true);
            alert.setAckTime(T0.AddMinutes(5));
            // found[0] is e2. Its ack time is read back as the first row of the query with the
            // flag set to true.
            manager.updateAlertAckInfo(alert);
            Assert.Equal(T0.AddMinutes(5), manager.getEventDetailsStoredProc(T0, T0.AddHours(1), true, 1, "10.0.0.5")[0].dtAckTime);
        }

        [Fact]
        public void ZerverListFollowsInsertAndDelete()
        {
            Assert.True(manager.EditZerverList(enumDbOperation.Insert, new List<string> { "10.0.0.5", "10.0.0.6" }));
            Assert.True(manager.EditZerverList(enumDbOperation.Delete, new List<string> { "10.0.0.5" }));
            Assert.Equal(new[] { "10.0.0.6" }, manager.getZerverList());
        }

        [Fact]
        public void DeviceAssociationIsStoredByDoorReaderAndCardsAreFound()
        {
            CameraInfo camera = new CameraInfo { DeviceId = "cam-1" };
            DoorReaderInfo reader = new DoorReaderInfo { DeviceId = "reader-1" };
            CameraDoorReaderAssocInfo assoc = new CameraDoorReaderAssocInfo(camera, new List<CameraInfo> { new CameraInfo { DeviceId = "cam-2" } }, reader);

            Assert.True(manager.insertDeviceAssoc(assoc));
            Assert.Equal(assoc, manager.getDeviceAssocInfo("reader-1"));
            manager.deleteDeviceAssoc(assoc);
            Assert.Null(manager.getDeviceAssocInfo("reader-1"));

            // The card is written straight into the host's database, and only the lookup goes
            // through the manager.
            host.Db.addAccessCard("4711", "J. Doe");
            Assert.Equal("J. Doe", manager.getAccessCardDetails("4711").Rows[0]["card_holder"]);
        }

        [Fact]
        public void AuditTrailIsQueriedByTimeAndParameters()
        {
            manager.insertUserActions("Console", "ann", "login", 1, T0, "10.0.0.9");
            manager.insertUserActions("Console", "bob", "logout", 2, T0.AddHours(2), "10.0.0.8");

            Assert.Equal(2, manager.getAllUserApplicationActions().Rows.Count);
            // The one-hour window from T0 holds only ann's login; bob's logout two hours later
            // falls outside it.
            Assert.Equal("ann", manager.getUserApplicationActionsForTime(T0, T0.AddHours(1)).Rows.Cast<System.Data.DataRow>().Single()["user_name"]);
            Assert.Equal("bob", manager.getUserApplicationActionsForQueryParams(T0, T0.AddHours(3), "Console", "", "logout", null).Rows[0]["user_name"]);
            Assert.Equal(new[] { "ann", "bob" }, manager.getDistinctUserNamesFromUserAppActions());
        }

        [Fact]
        public void MaintenanceDeletesOldRecordsAndHealthChecksPass()
        {
            manager.insertEventDetails("old", 1, "10.0.0.5", T0.AddDays(-40), "VZMD", "");
            manager.insertEventDetails("new", 1, "10.0.0.5", T0, "VZMD", "");
            manager.insertUserActions("Console", "ann", "login", 1, T0.AddDays(-40), "10.0.0.9");

            // The cutoff is T0 minus 30 days, so the event and the user action from 40 days back
            // are deleted. The event at T0 survives, even at the query's upper bound.
            Assert.True(manager.runDBMaintOperation(T0.AddDays(-30)));
            Assert.Equal(new[] { "new" }, manager.getEventDetailsStoredProc(T0.AddYears(-1), T0, true, 1, "10.0.0.5").Select(a => a.sDbAlertId));
            Assert.Equal(0, manager.getAllUserApplicationActions().Rows.Count);
            Assert.True(manager.TestDbConnection());
            Assert.True(manager.checkInterfaceCompatibility());
        }

        [Fact]
        public void MessagesReachTheClientsAndTheServer()
        {
            manager.BroadCastMessage("hello");
            VZAlert alert = new VZAlert();
            alert.setDbAlertId("e9");
            manager.BroadCastMsg("console", alert);
            manager.sendMsgToServer(enumCmd.OpenDoor);

            // sendMsgToServer reaches only the server, so the clients record just the two
            // broadcasts. They are checked right after the calls with no waiting.
            Assert.Equal(new[] { enumMsgType.String, enumMsgType.DeviceAlert }, messages.Select(m => m.Key).ToArray());
            Assert.Equal("hello", messages[0].Value);
            Assert.Equal("e9", ((VZAlert)messages[1].Value).getDbAlertId());
            Assert.Equal(enumCmd.OpenDoor, host.Server.ReceivedMessages.Single());
        }
    }
}
