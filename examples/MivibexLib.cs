/*
 * Drives a LocalManager against a database/server service at the ip and port given in args[0] and
 * args[1], using the same endpoint for both address pairs; a missing argument or a non-numeric
 * port throws before anything connects. After init and two checks it inserts a motion event under
 * a fresh GUID together with its detail, queries the events of camera 1 within an hour either side
 * of now, acknowledges the first stored event, adds the address to the server list, and writes,
 * reads back and deletes one camera/door-reader association. An optional card lookup, user-action
 * logging and counts, a maintenance run and broadcasts follow. The handler is detached before the
 * manager is closed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LorlaTra.CamData;
using Mivibex.Lib;

namespace Examples
{
    /// <summary>Examples.exe MivibexLib &lt;ip&gt; &lt;port&gt; [cardId]: LocalManager against a running
    /// database/server service (here the RemotingHost stand-in), one call of each job.</summary>
    public static class MivibexLib
    {
        public static void Run(string[] args)
        {
            string ip = args[0];
            int port = int.Parse(args[1]);
            LocalManager manager = new LocalManager(ip, port, ip, port);
            // Prints the type and text of each message the manager raises.
            manager.MessageArrived += (type, msg) => Console.WriteLine("message " + type + ": " + msg);
            manager.init(new RemoteDbConnParam { RemoteDbIP = ip, RemoteDbPort = port });
            Console.WriteLine("connected; database answers: " + manager.TestDbConnection()
                + ", interfaces compatible: " + manager.checkInterfaceCompatibility());

            DateTime now = DateTime.Now;
            // A new GUID each run keeps inserted event ids distinct.
            string eventId = Guid.NewGuid().ToString();
            manager.insertEventDetails(eventId, 1, ip, now, "VZMD", "Motion Detected");
            manager.editVZMDEvents(enumDbOperation.Insert, eventId, "zone 1");
            // The query window runs from one hour before to one hour after now, for camera 1 only,
            // so it covers the event just inserted.
            VZEventQuery query = new VZEventQuery(ip, now.AddHours(-1), now.AddHours(1), new List<int> { 1 }, null, true);
            foreach (VZAlert alert in manager.getEventsResultSortedList(query))
                Console.WriteLine("event " + alert.getDbAlertId() + " at " + alert.getAlertTime() + ": " + alert.getDescription());
            int count = 0;
            // The count is returned through the ref argument, and the method's own return value is
            // ignored.
            manager.getVZMDDetails(query, ref count);
            Console.WriteLine("motion-detection events: " + count);
            // Indexing [0] needs at least one stored event in the window; the one inserted above
            // should supply it.
            VZAlert acked = (VZAlert)manager.getEventDetailsStoredProc(now.AddHours(-1), now.AddHours(1), true, 1, ip)[0];
            acked.setAcknowledged(true);
            acked.setAckTime(DateTime.Now);
            manager.updateAlertAckInfo(acked);

            manager.EditZerverList(enumDbOperation.Insert, new List<string> { ip });
            Console.WriteLine("servers: " + string.Join(", ", manager.getZerverList()));

            // The association has cam-1 as its source, no secondary cameras, and reader-1 as its
            // target.
            CameraDoorReaderAssocInfo assoc = new CameraDoorReaderAssocInfo(new CameraInfo { DeviceId = "cam-1" },
                new List<CameraInfo>(), new DoorReaderInfo { DeviceId = "reader-1" });
            manager.insertDeviceAssoc(assoc);
            // The stored procedure is run for reader-1 before getDeviceAssocInfo reads that
            // reader's association.
            manager.executeStoredProcGetDeviceAssoc("reader-1");
            Console.WriteLine("reader-1 shows camera " + manager.getDeviceAssocInfo("reader-1").srcDevice.DeviceId);
            // The association is removed again, so a later run starts without it.
            manager.deleteDeviceAssoc(assoc);
            // The card lookup runs only when a third argument is given, and it reads the card_id
            // and card_holder columns.
            if (args.Length > 2)
                foreach (DataRow row in manager.getAccessCardDetails(args[2]).Rows)
                    Console.WriteLine("card " + row["card_id"] + ": " + row["card_holder"]);

            manager.insertUserActions("Examples", Environment.UserName, "ran the MivibexLib example", 1, now, ip);
            // Three counts follow: all actions, those within a minute either side of now, and
            // those from the application "Examples" with the other filters left null.
            Console.WriteLine("user actions: " + manager.getAllUserApplicationActions().Rows.Count + " in all, "
                + manager.getUserApplicationActionsForTime(now.AddMinutes(-1), now.AddMinutes(1)).Rows.Count + " this minute, "
                + manager.getUserApplicationActionsForQueryParams(now.AddMinutes(-1), now.AddMinutes(1), "Examples", null, null, null).Rows.Count + " from Examples; users: "
                + string.Join(", ", manager.getDistinctUserNamesFromUserAppActions()));

            // The cutoff passed is 30 days before now.
            Console.WriteLine("maintenance (older than 30 days): " + manager.runDBMaintOperation(now.AddDays(-30)));

            manager.BroadCastMessage("hello from the MivibexLib example");
            manager.BroadCastMsg("Examples", acked);
            manager.sendMsgToServer(enumCmd.OpenDoor);
            manager.dettachHandler();
            manager.close();
        }
    }
}
