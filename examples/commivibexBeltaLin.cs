/*
 * Runs the access-control manager against two AccessController objects, one of model 400 and one
 * of model 200, each serving UPnP on a free loopback port. Handlers print discoveries, removals,
 * reader lists, command results, pushed access events and alerts. After init, setLogin and
 * discover, the run waits until both controllers have a subscriber. It then sends door commands,
 * pushes two events from the 400, passes client messages through getMsgFromClient, disposes the
 * 200 and finishes the manager. The sleeps give the printed output time to appear before the next
 * step.
 */
using System;
using System.Threading;
using AccessControllers;
using com.mivibex.BeltaLin;

namespace Examples
{
    /// <summary>Examples.exe commivibexBeltaLin: the access-control manager with one stand-in controller of each
    /// model (found over SSDP on the loopback): readers, door commands, card-swipe and alert pushes, client
    /// messages, and a controller going away.</summary>
    public static class commivibexBeltaLin
    {
        public static void Run(string[] args)
        {
            // Both controllers start listening and answering SSDP searches in their constructors,
            // before the manager exists. They accept only the user "admin" with the password
            // "secret", the same login passed to setLogin.
            AccessController c400 = new AccessController("400", "00-1A-40-01", "admin", "secret");
            AccessController c200 = new AccessController("200", "00-1A-20-01", "admin", "secret");
            MiviBexAccessCtrlManager manager = new MiviBexAccessCtrlManager();
            manager.OnDeviceControllerDiscovered += (s, e) => Console.WriteLine("discovered " + ((DeviceControllerEventArgs)e).deviceIP + " (" + ((DeviceControllerEventArgs)e).deviceName + ")");
            manager.OnDeviceControllerRemoved += (s, e) => Console.WriteLine("removed " + ((DeviceControllerEventArgs)e).deviceIP);
            manager.OnDeviceListAvailable += (s, e) =>
            {
                DeviceListAvailableEventArgs list = (DeviceListAvailableEventArgs)e;
                foreach (DoorReaderInfo r in list.doorReaders) Console.WriteLine("  reader " + list.deviceIP + " #" + r.index + " " + r.name + ": " + r.mode);
            };
            manager.OnAccessEvent += (s, e) =>
            {
                // This event carries either command results or pushed access events. Each 'as'
                // test gives null for the other kind, so an argument of any other type prints
                // nothing.
                AccessCommandEventArgs cmd = e as AccessCommandEventArgs;
                if (cmd != null) Console.WriteLine("command " + cmd.Access_cmd_type + " on " + cmd.DeviceIP + " door " + cmd.DoorIndex + ": " + cmd.ReturnVal + " (" + cmd.CmdStatus + ")");
                PushEventArgs push = e as PushEventArgs;
                if (push != null) foreach (AccessEvent a in push.AccessEventData) Console.WriteLine("access event " + a.Type + " at " + a.DeviceIP + " reader " + a.DoorReaderName);
            };
            manager.OnAccessEventAlert += (s, e) =>
            {
                Mivibex.Lib.DeviceAlert a = ((AccessAlertEventArgs)e).AccessAlert;
                Console.WriteLine("alert " + a.sAlertCategory + " " + a.sDeviceId + ": " + a.sAlertDescription);
            };

            manager.init();
            manager.setLogin(new loginInfo("admin", "secret"));
            manager.discover();
            while (c400.Subscribers == 0 || c200.Subscribers == 0) Thread.Sleep(100);

            string ip400 = "127.0.0.1:" + c400.Port, ip200 = "127.0.0.1:" + c200.Port;
            manager.doAccessAction(MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR_STEADY, ip400, "0", null, "2", null, null);
            manager.doAccessAction(MiviBexAccessCtrlManager.Enum_AccessActions.CLOSE_ALL_DOORS_STEADY, ip400, "0", null, "0", null, null);
            manager.doAccessAction(MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR, ip200, "0", null, "1", "admin", "secret");
            manager.doAccessAction(MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_ALL_DOORS_STEADY, ip200, "0", null, "0", "admin", "secret");
            manager.doAccessAction(MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR, ip200, "0", null, "5", "admin", "secret");
            Thread.Sleep(1000);

            // SendEvent escapes the value and posts it as a GENA NOTIFY to each subscriber the
            // controller holds. The serial is appended with its dashes removed, so "00-1A-40-01"
            // becomes "001A4001".
            c400.SendEvent("allDoorUnitAndReaderStates", "DUS-1-1AUS-0RS-1-1RM-5-5DS-0-0RA-0-1-0-0-0-0-0-0SNO-" + c400.Serial.Replace("-", ""));
            // SendEvent escapes the markup in this value, so it reaches the subscriber as the text
            // of the event variable.
            c400.SendEvent("event", "<device>" + c400.Serial + "</device><type>201</type><timestamp>x " + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                + "</timestamp><reason>Front 1</reason><address>0.0.0</address><reference>4711</reference><persno>J.Doe</persno><message>12</message>");
            c400.SendEvent("event", "<device>" + c400.Serial + "</device><type>304</type><timestamp>x " + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                + "</timestamp><reason>Garage</reason><address>0.1.0</address><reference></reference><persno></persno><message></message>");
            Thread.Sleep(1000);

            Console.WriteLine("client message DISCOVER:");
            // MsgType holds the action enum's value cast to short, so client messages name the
            // same actions as doAccessAction.
            manager.getMsgFromClient(new AccessMgrMsg { MsgType = (short)MiviBexAccessCtrlManager.Enum_AccessActions.DISCOVER });
            manager.getMsgFromClient(new AccessMgrMsg { MsgType = (short)MiviBexAccessCtrlManager.Enum_AccessActions.RESET_ALL_DOORS_STEADY, DeviceIP = ip200, UserName = "admin", Password = "secret" });
            Thread.Sleep(1000);
            Console.WriteLine("client message CONNECTION_RESET for " + ip400 + ":");
            manager.getMsgFromClient(new AccessMgrMsg { MsgType = (short)MiviBexAccessCtrlManager.Enum_AccessActions.CONNECTION_RESET, DeviceIP = ip400 });
            Thread.Sleep(2000);

            Console.WriteLine("the 200 goes away:");
            // Dispose sends ssdp:byebye and closes the controller's listeners, which is what the
            // removal handler is there to print.
            c200.Dispose();
            Thread.Sleep(1000);
            // The manager is finished while the 400 still answers, and the 400 is disposed last.
            manager.finish();
            c400.Dispose();
        }
    }
}
