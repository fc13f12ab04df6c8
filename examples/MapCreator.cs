using System;
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using CreateMapActivex;
using LorlaTra.CamData;
using NvrStandIn;
using MiviBexAccessCtrlManager = com.mivibex.BeltaLin.MiviBexAccessCtrlManager;

namespace Examples
{
    /// <summary>Examples.exe MapCreator [auto] [map.TMF]: the site-map control as its host runs it, with the server
    /// table of a stand-in NVR (two cameras, started here) and an access controller with two door readers, and the
    /// camera/door-reader associations kept by the stand-in database service (RemotingHost, started here). Load
    /// Cameras fills the tree; New Map asks for a picture; drag devices on it, rotate and lock them from their
    /// menus, save a .TMF, link maps, play live video. A door command is printed and answered as done. "auto" loads
    /// the cameras and the given map, shows an alert on camera 1 of the map and prints the trees.</summary>
    public static class MapCreator
    {
        private const string Controller = "127.0.0.2";

        public static void Run(string[] args)
        {
            bool auto = args.Length > 0 && args[0] == "auto";
            string mapFile = args.Skip(auto ? 1 : 0).FirstOrDefault();
            NvrServer nvr = new NvrServer(NvrServer.FreePort(), "admin", "admin", 2).Start();
            int dbPort = NvrServer.FreePort();
            RemotingHost.Host db = RemotingHost.Host.Start(dbPort);

            Hashtable servers = new Hashtable();
            ServerInfo nvrInfo = new ServerInfo();
            nvrInfo.setServerIP(nvr.Address);
            nvrInfo.setServerName("NVR 1");
            nvrInfo.setServerType(ServerType.VidZerver);
            nvrInfo.setUsername(nvr.User);
            nvrInfo.setPassword(nvr.Password);
            nvrInfo.setDevices(new Hashtable());
            for (short i = 0; i < 2; i++)
            {
                CameraInfo camera = new CameraInfo { DeviceId = nvr.Address + "-" + i, DeviceName = "Camera " + (i + 1), ZerverIP = nvr.Address, DISPINDEX = i };
                camera.setCameraIndex(i);
                camera.setCameraName(camera.DeviceName);
                camera.setCodec("mjpeg");
                nvrInfo.AddDevice(i, camera);
            }
            servers[nvr.Address] = nvrInfo;
            ServerInfo acInfo = new ServerInfo();
            acInfo.setServerIP(Controller);
            acInfo.setServerName("Controller 1");
            acInfo.setServerType(ServerType.AccessControl);
            acInfo.setDevices(new Hashtable());
            for (short i = 0; i < 2; i++)
                acInfo.AddDevice(i, new DoorReaderInfo { DeviceId = Controller + "-" + i, DeviceName = "Door " + (i + 1), ControllerIP = Controller, doorReaderIndex = i });
            servers[Controller] = acInfo;

            Form form = new Form { Text = "MapCreator", Width = 1000, Height = 700 };
            CreateMapActivex.MapCreator map = new CreateMapActivex.MapCreator { Dock = DockStyle.Fill };
            form.Controls.Add(map);
            Mivibex.Lib.LocalManager manager = new Mivibex.Lib.LocalManager("127.0.0.1", dbPort, "127.0.0.1", dbPort);
            map.LocalMgr = manager;
            map.LoadCameraClicked += () => { map.generateTreeView(servers, true); return true; };
            map.TreeMapListSelected += id => Console.WriteLine("map selected: " + id);
            map.OnAccessControlCommand += (s, e) =>
            {
                AccessControlCommandEventArgs command = (AccessControlCommandEventArgs)e;
                Console.WriteLine("door command " + command.access_cmd + " for " + command.doorReaderInfo.DeviceId);
                // The host hands the command to the access-control manager; here it is reported done at once.
                MiviBexAccessCtrlManager.Enum_AccessActions done;
                if (Enum.TryParse(command.access_cmd.ToString(), out done) || Enum.TryParse(command.access_cmd + "_STEADY", out done))
                    map.updateAccessDeviceImage(command.doorReaderInfo.doorReaderIndex < 0 ? command.doorReaderInfo.ControllerIP : command.doorReaderInfo.DeviceId, done);
            };
            form.Shown += (s, e) =>
            {
                if (!auto) return;
                map.invokeLoadCamera_Click(map, EventArgs.Empty);
                if (mapFile != null) Console.WriteLine("map loaded: " + map.loadMap(mapFile));
                Console.WriteLine("alert on camera 1: " + map.displayAlert(nvr.Address + "-0", true));
                foreach (Control c in map.Controls.Find("treeCamera", true))
                    foreach (TreeNode n in ((TreeView)c).Nodes) Print(n, "");
                foreach (Control c in map.Controls.Find("treeViewMapList", true))
                    foreach (TreeNode n in ((global::ZTreeViewSearch.ztvSearchCtrl)c).ZTreeView1.Nodes) Print(n, "map ");
            };
            Application.Run(form);
            manager.dettachHandler();
            db.Dispose();
            nvr.Stop();
        }

        private static void Print(TreeNode node, string prefix)
        {
            Console.WriteLine(prefix + new string(' ', 2 * node.Level) + node.Text);
            foreach (TreeNode child in node.Nodes) Print(child, prefix);
        }
    }
}
