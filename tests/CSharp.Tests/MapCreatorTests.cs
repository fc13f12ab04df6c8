using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using CreateMapActivex;
using LorlaTra.CamData;
using Mivibex.Lib;
using NvrStandIn;
using Xunit;
using ZTreeViewControl;

namespace CSharp.Tests
{
    /// <summary>010 MapCreator as a host runs it: the server table of a stand-in NVR (two cameras) and an access
    /// controller (two door readers), maps made from a picture and saved as .TMF files in a temporary folder. The
    /// control's dialogs are answered as a user would: message boxes with Yes, file dialogs with the next file of
    /// <see cref="files"/>, other forms by the next action of <see cref="forms"/>.</summary>
    public class MapCreatorTests : IDisposable
    {
        /// <summary>
        /// F widens this with Static, so one helper reads both static and instance fields.
        /// </summary>
        private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;
        /// <summary>
        /// The access controller exists only in the server table. Its door readers get ids of this
        /// address, a dash and the index.
        /// </summary>
        private const string Controller = "127.0.0.2";
        /// <summary>
        /// Each test instance starts its own NVR on a free port, and Dispose stops it.
        /// </summary>
        private readonly NvrServer nvr = new NvrServer(NvrServer.FreePort(), "admin", "pw", 2).Start();
        /// <summary>One folder for every test's files: the file dialog opens in the folder it was last in, and
        /// complains (in a message box of its own) when that folder is gone.</summary>
        private static readonly string dir = Path.Combine(Path.GetTempPath(), "MapCreatorTests");
        /// <summary>
        /// The shared folder can hold several tests' files. This prefix lets Dispose delete only
        /// this instance's own.
        /// </summary>
        private readonly string prefix = Guid.NewGuid().ToString("N");
        private readonly Form form = new Form { Width = 1000, Height = 700 };
        private readonly MapCreator map = new MapCreator { Dock = DockStyle.Fill };
        /// <summary>
        /// Maps each server IP to its ServerInfo. It is filled by Server and given to
        /// generateTreeView on Load Cameras.
        /// </summary>
        private readonly Hashtable servers = new Hashtable();
        /// <summary>
        /// Holds each message box text answered, in order. Tests read the latest one with
        /// boxes.Last().
        /// </summary>
        private readonly List<string> boxes = new List<string>();
        /// <summary>
        /// Holds the paths the file dialog gets, where null means Cancel. The head is removed only
        /// when the dialog closes, so a retried dialog sees the same file.
        /// </summary>
        private readonly Queue<string> files = new Queue<string>();
        /// <summary>
        /// Counts how often each open file dialog has been answered, which picks between typing the
        /// file and typing its folder.
        /// </summary>
        private readonly Dictionary<Form, int> dialogs = new Dictionary<Form, int>();
        /// <summary>
        /// Holds one action for each modal form of the CreateMapActivex namespace, taken in order.
        /// </summary>
        private readonly Queue<Action<Form>> forms = new Queue<Action<Form>>();
        /// <summary>
        /// A WinForms timer ticks on the UI thread, so it still fires inside the modal loops that
        /// the tests' calls enter.
        /// </summary>
        private readonly System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 50 };
        /// <summary>
        /// Holds the task that stops thumbnail creation. It starts completed, so the first stop can
        /// begin, and a new one starts only after the last has finished.
        /// </summary>
        private Task thumbnails = Task.FromResult(0);

        /// <summary>The icons are read from the program folder, which under the test host is the host's.</summary>
        private readonly string images = Path.Combine(Application.StartupPath, "images");
        /// <summary>
        /// This is true only when the constructor made the images folder, so Dispose removes it
        /// only then.
        /// </summary>
        private readonly bool copied;

        public MapCreatorTests()
        {
            Directory.CreateDirectory(dir);
            if (!Directory.Exists(images))
            {
                copied = true;
                foreach (string file in Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "images"), "*", SearchOption.AllDirectories))
                {
                    // The path relative to the build's images folder is kept. For example, a file
                    // at images/a/b.png lands at the same relative place under the host's images
                    // folder.
                    string target = images + file.Substring(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "images").Length);
                    Directory.CreateDirectory(Path.GetDirectoryName(target));
                    File.Copy(file, target);
                }
            }
            ServerInfo nvrInfo = Server(nvr.Address, "NVR 1", ServerType.VidZerver);
            // The NVR's user and password go into its ServerInfo. The live-video test streams from
            // this server.
            nvrInfo.setUsername(nvr.User);
            nvrInfo.setPassword(nvr.Password);
            for (short i = 0; i < 2; i++)
            {
                // Index i is zero-based, while names are one-based: index 0 is "Camera 1" with id
                // address-0, the same id Cam(nvr, 0) builds.
                CameraInfo camera = new CameraInfo { DeviceId = nvr.Address + "-" + i, DeviceName = "Camera " + (i + 1), ZerverIP = nvr.Address, DISPINDEX = i };
                camera.setCameraIndex(i);
                camera.setCameraName(camera.DeviceName);
                camera.setCodec("mjpeg");
                nvrInfo.AddDevice(i, camera);
            }
            ServerInfo acInfo = Server(Controller, "Controller 1", ServerType.AccessControl);
            for (short i = 0; i < 2; i++)
                acInfo.AddDevice(i, new DoorReaderInfo { DeviceId = Controller + "-" + i, DeviceName = "Door " + (i + 1), ControllerIP = Controller, doorReaderIndex = i });
            // The host answers the Load Cameras button with its server table.
            map.LoadCameraClicked += () => { map.generateTreeView(servers, true); return true; };
            form.Controls.Add(map);
            // The form is shown so the controls get handles, which PointToScreen, BeginInvoke and
            // the drag tests need.
            form.Show();
            closer.Tick += (s, e) =>
            {
                // The list is copied first, because answering a form can close it and change
                // OpenForms during the loop.
                foreach (Form open in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (open.GetType().Name == "MessageBoxForm")
                    {
                        // The text is read from the box's private field before Yes is set, since
                        // setting DialogResult closes the modal box.
                        boxes.Add((string)open.GetType().GetField("msgbox_text", Private).GetValue(open));
                        open.DialogResult = DialogResult.Yes;
                    }
                    else if (open.GetType().Name == "DialogForm" && open.Visible && files.Count > 0 && !Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "MessageBoxForm"))
                    {
                        // The file is typed and Open pressed. A dialog that opens in a folder that is gone answers
                        // with a message box of its own; then the file's folder is typed first, as a user would.
                        // The file is taken when the dialog closes. Mono's file view makes thumbnails of the
                        // folder's pictures on a thread that Invokes the dialog under a lock, which Open takes on
                        // this thread to stop it: the two would wait for each other, so it is stopped elsewhere first.
                        FileDialog dialog = (FileDialog)open.GetType().GetField("owner", Private).GetValue(open);
                        object view = typeof(FileDialog).GetField("mwfFileView", Private).GetValue(dialog);
                        if (view.GetType().GetField("thumbCreator", Private).GetValue(view) != null)
                        {
                            // While thumbnail creation runs, the stop runs on a pool thread and
                            // this tick skips the dialog. A later tick tries again once
                            // thumbCreator is null.
                            if (thumbnails.IsCompleted) thumbnails = Task.Run(() => view.GetType().GetMethod("StopThumbnailCreation", Private).Invoke(view, null));
                            continue;
                        }
                        int tries;
                        dialogs.TryGetValue(open, out tries);
                        // On the first answer, a FormClosed handler is attached that removes this
                        // file from the queue, forgets the dialog and detaches itself. This way
                        // one queued file lasts through retries.
                        if (tries == 0)
                        {
                            FormClosedEventHandler closed = null;
                            closed = (o, a) => { files.Dequeue(); dialogs.Remove(open); open.FormClosed -= closed; };
                            open.FormClosed += closed;
                        }
                        dialogs[open] = tries + 1;
                        if (files.Peek() == null) // a null file: Cancel
                        {
                            // The Cancel click is posted rather than made here, so it runs after
                            // the tick returns. The closed handler then removes the null entry.
                            open.BeginInvoke((Action)((Button)typeof(FileDialog).GetField("cancelButton", Private).GetValue(dialog)).PerformClick);
                            continue;
                        }
                        ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Private).GetValue(dialog)).Text = tries % 2 == 1 ? Path.GetDirectoryName(files.Peek()) : files.Peek();
                        open.BeginInvoke((Action)((Button)typeof(FileDialog).GetField("openSaveButton", Private).GetValue(dialog)).PerformClick);
                    }
                    else if (open.Modal && open.Visible && forms.Count > 0 && open.GetType().Namespace == "CreateMapActivex")
                        forms.Dequeue()(open);
                }
            };
            closer.Start();
        }

        public void Dispose()
        {
            // The timer goes first, so no dialog is answered while the form and control are torn
            // down.
            closer.Dispose();
            // The control goes back to Lib1 before disposal, because one test switches it to Lib2.
            map.CurrImageLib = EImageLib.Lib1;
            form.Dispose();
            nvr.Stop();
            foreach (string file in Directory.GetFiles(dir, prefix + "*")) File.Delete(file);
            if (copied) Directory.Delete(images, true);
        }

        private ServerInfo Server(string ip, string name, ServerType type)
        {
            // The empty device table lets AddDevice fill it. The server is stored under its IP in
            // servers at once.
            ServerInfo server = new ServerInfo();
            server.setServerIP(ip);
            server.setServerName(name);
            server.setServerType(type);
            server.setDevices(new Hashtable());
            servers[ip] = server;
            return server;
        }

        /// <summary>
        /// The control is passed as target even for static fields, where reflection ignores it.
        /// </summary>
        private T F<T>(string name) { return (T)typeof(MapCreator).GetField(name, Private | BindingFlags.Static).GetValue(map); }
        /// <summary>
        /// Invokes a private instance method, mostly the control's event handlers, with the given
        /// sender and event arguments.
        /// </summary>
        private object Call(string method, params object[] args) { return typeof(MapCreator).GetMethod(method, Private).Invoke(map, args); }
        private void Click(string menuItem) { F<MenuItem>(menuItem).PerformClick(); }
        /// <summary>
        /// The control keeps each placed device's Label in slLabelList, keyed by device id.
        /// </summary>
        private Label DeviceLabel(string id) { return (Label)F<SortedList>("slLabelList")[id]; }
        private static string Cam(NvrServer nvr, int i) { return nvr.Address + "-" + i; }

        /// <summary>A picture of w x h written to the test folder.</summary>
        private string Picture(string name, int w = 400, int h = 300)
        {
            // The prefix puts the picture among the files Dispose deletes.
            string path = Path.Combine(dir, prefix + name);
            using (Bitmap bmp = new Bitmap(w, h)) bmp.Save(path, ImageFormat.Png);
            return path;
        }

        /// <summary>Load Cameras, then New Map on a picture chosen in the file dialog.</summary>
        private void NewMap(string picture = "floor.png")
        {
            // Loading cameras comes first, because the New Map button is enabled only after the
            // tree is built.
            map.invokeLoadCamera_Click(this, EventArgs.Empty);
            // The picture is queued before newMap, since newMap opens the file dialog modally and
            // the timer answers from this queue.
            files.Enqueue(Picture(picture));
            map.newMap();
        }

        private void Select(string deviceId)
        {
            ZTreeView tree = F<ZTreeView>("treeCamera");
            // The tree is searched by device id, and the found node becomes the node that Place
            // drops.
            tree.SelectedNode = (TreeNode)tree.Find(deviceId);
        }

        /// <summary>Drops the tree's node of a device on the map at (x, y), as the drag from the tree ends.</summary>
        private Label Place(string deviceId, int x, int y)
        {
            Select(deviceId);
            PictureBox pic = F<PictureBox>("picMap");
            Point screen = pic.PointToScreen(new Point(x, y));
            // The data format is the node's type name, and the drop handler reads the node back
            // under that name.
            DataObject data = new DataObject("ZTreeViewControl.ZTreeNode", F<ZTreeView>("treeCamera").SelectedNode);
            // DragEventArgs carry screen coordinates, so the map point is converted and the
            // handler converts it back. The label lands at (x, y).
            Call("picMap_DragDrop", pic, new DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.Move, DragDropEffects.Move));
            return DeviceLabel(deviceId);
        }

        /// <summary>Right button on a device's label (selects it), as before its context menu.</summary>
        private void RightClick(Label label) { Call("lblMapTag_MouseDown", label, new MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)); }

        private TreeNodeCollection MapTree() { return F<ZTreeViewSearch.ztvSearchCtrl>("treeViewMapList").ZTreeView1.Nodes; }

        /// <summary>
        /// Reads one fixed pixel, which tells apart the icons of the two image libraries.
        /// </summary>
        private static Color Pixel(Image image) { return ((Bitmap)image).GetPixel(4, 4); }

        [Fact]
        public void LoadCamerasBuildsTheDeviceTreeFromTheServerTableAndLoadsTheIcons()
        {
            map.invokeLoadCamera_Click(this, EventArgs.Empty);

            ZTreeView tree = F<ZTreeView>("treeCamera");
            // The tree has a group node per server type, a server node under each, and the devices
            // under their server.
            Assert.Equal(new[] { "Network Video Recorders", "Access Controllers" }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal(new[] { "Camera 1", "Camera 2" }, tree.Nodes[0].Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal(new[] { "Door 1", "Door 2" }, tree.Nodes[1].Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
            // The camera icon's expected pixel shows the icons were read from the images folder.
            Assert.Equal(Color.FromArgb(0x30, 0x60, 0xc0), Pixel(F<Image>("imgN_CAMERA")));
            Assert.True(F<ZButton.ZButton>("btnNewMap").Enabled);
        }

        [Fact]
        public void NewMapTakesThePictureAndStartsAnUntitledMap()
        {
            NewMap();

            Assert.Equal(new Size(400, 300), F<PictureBox>("picMap").Image.Size);
            Assert.Equal("Untitled", map.getMapFileName());
            Assert.Equal("Untitled", MapTree()[0].Text);
            // getMapSave stays true while the map has changes not yet saved. A successful saveMap
            // turns it false.
            Assert.True(map.getMapSave());
        }

        [Fact]
        public void ACancelledSaveLeavesTheMapUnsaved()
        {
            NewMap();
            // Null makes the timer press Cancel in the save dialog.
            files.Enqueue(null);
            map.saveAsMap();

            Assert.True(map.getMapSave());
        }

        [Fact]
        public void DevicesArePlacedRotatedAndLocked()
        {
            NewMap();
            Label camera = Place(Cam(nvr, 0), 50, 60);
            Label door = Place(Controller + "-1", 200, 100);

            Assert.Equal(new Point(50, 60), camera.Location);
            Assert.Same(F<Image>("imgN_CAMERA"), camera.Image);
            Assert.Same(F<Image>("img_DOORRESET"), door.Image);
            // getCameras returns every placed device, door readers too, keyed by device id in
            // sorted order.
            Assert.Equal(new[] { Cam(nvr, 0), Controller + "-1" }, map.getCameras(map.getCurrentMapId()).Keys.Cast<string>());

            RightClick(camera);
            Click("mnuRotate90");
            // A 90° turn from the north icon gives direction 2 with the east icon. In the
            // old-format test, direction 6 goes with the west icon.
            Assert.Equal(2, ((CameraInfo)map.getCameras(map.getCurrentMapId())[Cam(nvr, 0)]).getDirection());
            Assert.Same(F<Image>("imgE_CAMERA"), camera.Image);

            // A locked device does not start a drag with the left button; an unlocked one does.
            Click("mnuLockPosition");
            Assert.True(((DeviceInfo)map.getCameras(map.getCurrentMapId())[Cam(nvr, 0)]).LockPosition);
            // blblMouseDown is set only when a left press starts a drag. The locked camera leaves
            // it false, and the unlocked door sets it.
            Call("lblMapTag_MouseDown", camera, new MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0));
            Assert.False(F<bool>("blblMouseDown"));
            Call("lblMapTag_MouseDown", door, new MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0));
            Assert.True(F<bool>("blblMouseDown"));

            RightClick(camera);
            Click("mnuDelete");
            // Deleting removes the device from the map's table, from the cmbCameras list and from
            // picMap's controls, leaving only the door.
            Assert.Equal(new[] { Controller + "-1" }, map.getCameras(map.getCurrentMapId()).Keys.Cast<string>());
            Assert.Equal(new[] { "Door 2" }, F<ComboBox>("cmbCameras").Items.Cast<string>());
            Assert.Equal(new[] { door }, F<PictureBox>("picMap").Controls.Cast<Control>());
        }

        [Fact]
        public void SavedMapLoadsWithItsDevicesWhereTheyWere()
        {
            NewMap();
            Label camera = Place(Cam(nvr, 1), 120, 80);
            RightClick(camera);
            Click("mnuRotate180");
            string file = Path.Combine(dir, prefix + "site.TMF");
            Assert.True(map.saveMap(file));
            // The file starts with a 100-byte ASCII header padded with spaces and naming version
            // 2.1.0, and the serialized map collection follows.
            Assert.Equal("MivibexClassLibrary:Version:2.1.0:".PadRight(100), Encoding.ASCII.GetString(File.ReadAllBytes(file), 0, 100));
            Assert.False(map.getMapSave());

            // Clear Map removes every label, so the label found after loading is a new one built
            // from the file.
            F<ZButton.ZButton>("btnClearMap").PerformClick();
            Assert.Empty(F<PictureBox>("picMap").Controls);
            Assert.True(map.loadMap(file));

            Assert.True(map.isMapLoaded());
            Label loaded = DeviceLabel(Cam(nvr, 1));
            Assert.NotSame(camera, loaded);
            Assert.Equal(new Point(120, 80), loaded.Location);
            // The 180° turn is stored in the file, so the loaded label shows the south icon.
            Assert.Same(F<Image>("imgS_CAMERA"), loaded.Image);
            Assert.Equal("Camera 2", loaded.AccessibleName);
            // Loading a missing file returns false and leaves picMap without a picture.
            Assert.False(map.loadMap(Path.Combine(dir, prefix + "missing.TMF")));
            Assert.Null(F<PictureBox>("picMap").Image);
        }

        [Fact]
        public void OldFormatMapIsConvertedInPlaceAndABackupKept()
        {
            map.invokeLoadCamera_Click(this, EventArgs.Empty);
            // Builds a map in the older types and writes it with a 2.0.0 header, as the older
            // version saved it.
            Mivibex.Lib.CamData.CameraInfo oldCamera = new Mivibex.Lib.CamData.CameraInfo();
            oldCamera.setCameraId(Cam(nvr, 0));
            oldCamera.setCameraName("Camera 1");
            oldCamera.setX(30);
            oldCamera.setY(40);
            oldCamera.setDirection(6);
            Mivibex.Lib.Map.MapInfo oldMap = new Mivibex.Lib.Map.MapInfo();
            oldMap.setMapIdentifier("old-1");
            oldMap.setMapCaption("Old floor");
            oldMap.setMap(new Bitmap(300, 200));
            oldMap.setCameras(new SortedList { { oldCamera.getCameraId(), oldCamera } });
            oldMap.setMapLinks(new SortedList());
            Mivibex.Lib.Map.MapCollectionInfo oldCollection = new Mivibex.Lib.Map.MapCollectionInfo();
            oldCollection.setMainMapId("old-1");
            oldCollection.setMapList(new Hashtable { { "old-1", oldMap } });
            string file = Path.Combine(dir, prefix + "old.TMF");
            using (FileStream stream = File.Create(file))
            {
                stream.Write(Encoding.ASCII.GetBytes("MivibexClassLibrary:Version:2.0.0:".PadRight(100)), 0, 100);
                new BinaryFormatter().Serialize(stream, oldCollection);
            }
            byte[] before = File.ReadAllBytes(file);

            Assert.True(map.loadMap(file));

            // The original bytes must be copied to CopyOfOldMaps under the static AppStartupPath,
            // and the file itself rewritten with the 2.1.0 header.
            string backup = (string)typeof(MapCreator).GetField("AppStartupPath", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null) + "/CopyOfOldMaps/" + Path.GetFileName(file);
            Assert.Equal(before, File.ReadAllBytes(backup));
            // The backup lies outside the test folder, so Dispose would not delete it.
            File.Delete(backup);
            Assert.StartsWith("MivibexClassLibrary:Version:2.1.0:", Encoding.ASCII.GetString(File.ReadAllBytes(file), 0, 100));
            Assert.Equal("Old floor", MapTree()[0].Text);
            Label camera = DeviceLabel(Cam(nvr, 0));
            Assert.Equal(new Point(30, 40), camera.Location);
            // The old direction 6 becomes the west icon, and the position (30, 40) is kept.
            Assert.Same(F<Image>("imgW_CAMERA"), camera.Image);
        }

        /// <summary>A type that no map holds; each one read back is counted.</summary>
        [Serializable]
        private class NotOfAMap : ISerializable
        {
            /// <summary>
            /// The deserialization constructor raises Read. A count of 0 after a load means the
            /// loader refused the file without building this object.
            /// </summary>
            public static int Read;
            public NotOfAMap() { }
            private NotOfAMap(SerializationInfo info, StreamingContext context) { Read++; }
            public void GetObjectData(SerializationInfo info, StreamingContext context) { }
        }

        /// <summary>A map file of the given version (2.1.0, or the old 2.0.0) whose map lists a NotOfAMap among its
        /// devices.</summary>
        private string MapHoldingAnotherType(string name, string version)
        {
            object collection;
            if (version == "2.0.0")
            {
                Mivibex.Lib.Map.MapInfo oldMap = new Mivibex.Lib.Map.MapInfo();
                oldMap.setMapIdentifier("other-1");
                oldMap.setMap(new Bitmap(300, 200));
                oldMap.setCameras(new SortedList { { "other", new NotOfAMap() } });
                oldMap.setMapLinks(new SortedList());
                Mivibex.Lib.Map.MapCollectionInfo oldCollection = new Mivibex.Lib.Map.MapCollectionInfo();
                oldCollection.setMainMapId("other-1");
                oldCollection.setMapList(new Hashtable { { "other-1", oldMap } });
                collection = oldCollection;
            }
            else
            {
                LorlaTra.Map.MapInfo newMap = new LorlaTra.Map.MapInfo();
                newMap.setMapIdentifier("other-1");
                newMap.setMap(new Bitmap(300, 200));
                newMap.setDevices(new SortedList { { "other", new NotOfAMap() } });
                newMap.setMapLinks(new SortedList());
                LorlaTra.Map.MapCollectionInfo newCollection = new LorlaTra.Map.MapCollectionInfo();
                newCollection.setMainMapId("other-1");
                newCollection.setMapList(new Hashtable { { "other-1", newMap } });
                collection = newCollection;
            }
            string file = Path.Combine(dir, prefix + name);
            using (FileStream stream = File.Create(file))
            {
                // The header and payload are laid out as saveMap writes them, so only the foreign
                // type sets the file apart.
                stream.Write(Encoding.ASCII.GetBytes(("MivibexClassLibrary:Version:" + version + ":").PadRight(100)), 0, 100);
                new BinaryFormatter().Serialize(stream, collection);
            }
            return file;
        }

        /// <summary>Loading, converting and linking a map read only the types a map holds: a saved map with a camera,
        /// a door reader and its device list read by the host loads, a file holding another type is refused.</summary>
        [Fact]
        public void MapFilesHoldingAnotherTypeAreRefused()
        {
            // Read is static and shared by every test, so it is reset first.
            NotOfAMap.Read = 0;
            NewMap();
            Place(Cam(nvr, 0), 50, 60);
            Place(Controller + "-1", 200, 100);
            Assert.Equal(2, map.getCameras(map.getCurrentMapId()).Values.Count);
            string saved = Path.Combine(dir, prefix + "saved.TMF");
            Assert.True(map.saveMap(saved));
            // A saved map with both device kinds still loads, and the door keeps its place.
            map.loadMap(saved);
            Assert.True(map.isMapLoaded());
            Assert.Equal(new Point(200, 100), DeviceLabel(Controller + "-1").Location);

            map.loadMap(MapHoldingAnotherType("other.TMF", "2.1.0"));
            Assert.False(map.isMapLoaded());
            // The new-format file is refused with a message box whose text the timer recorded.
            Assert.Equal("Not a Valid Map File(TMF)", boxes.Last());
            string old = MapHoldingAnotherType("otherold.TMF", "2.0.0");
            map.loadMap(old);
            // Any backup made of the old-format file is deleted. File.Delete does nothing when no
            // backup exists.
            File.Delete((string)typeof(MapCreator).GetField("AppStartupPath", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null) + "/CopyOfOldMaps/" + Path.GetFileName(old));
            Assert.False(map.isMapLoaded());
            Assert.Equal(0, NotOfAMap.Read);

            map.loadMap(saved);
            PictureBox pic = F<PictureBox>("picMap");
            Point screen = pic.PointToScreen(new Point(300, 200));
            // Dropping bitmap data taken from picLink's image creates a map link PictureBox at the
            // drop point.
            Call("picMap_DragDrop", pic, new DragEventArgs(new DataObject(DataFormats.Bitmap, F<PictureBox>("picLink").Image), 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.Copy));
            // The right press selects the link, so the Link Map menu acts on it.
            Call("picMapLink_MouseDown", pic.Controls.OfType<PictureBox>().Single(), new MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0));
            // The file is queued before the click, because Link Map opens the file dialog modally.
            files.Enqueue(MapHoldingAnotherType("linked.TMF", "2.1.0"));
            Click("mnuLinkMap");
            // Linking refuses the foreign type too, and NotOfAMap.Read stays 0.
            Assert.Contains("Not a map file type", boxes.Last());
            Assert.Equal(0, NotOfAMap.Read);
        }

        [Fact]
        public void MapLinkJoinsALinkedMapUnderItsMapInTheTree()
        {
            NewMap("lower.png");
            Place(Cam(nvr, 1), 10, 10);
            // txtMapName_Leave commits the name, and MapTree later shows it.
            SetMapName("Lower floor");
            string lower = Path.Combine(dir, prefix + "lower.TMF");
            map.saveMap(lower);
            F<ZButton.ZButton>("btnClearMap").PerformClick();

            files.Enqueue(Picture("upper.png"));
            map.newMap();
            SetMapName("Upper floor");
            PictureBox pic = F<PictureBox>("picMap");
            Point screen = pic.PointToScreen(new Point(300, 200));
            Call("picMap_DragDrop", pic, new DragEventArgs(new DataObject(DataFormats.Bitmap, F<PictureBox>("picLink").Image), 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.Copy));
            PictureBox link = pic.Controls.OfType<PictureBox>().Single();
            Call("picMapLink_MouseDown", link, new MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0));
            // A map whose key is already here is refused; the chosen file, refused or linked, is saved over at once.
            string upper = Path.Combine(dir, prefix + "upper.TMF");
            // The upper map is saved before linking its own file, so that file holds a map key
            // that is already loaded.
            map.saveMap(upper);
            files.Enqueue(upper);
            Click("mnuLinkMap");
            Assert.Contains("Map with this map key exists, map not linked", boxes);
            Assert.True(map.saveMap(upper));
            files.Enqueue(lower);
            Click("mnuLinkMap");
            // The lower map is saved back to its file after it has been linked.
            Assert.True(map.saveMap(lower));

            TreeNode upperNode = MapTree()[0];
            Assert.Equal("Upper floor", upperNode.Text);
            Assert.Equal("Lower floor", upperNode.Nodes.Cast<TreeNode>().Single().Text);
            // The camera counts as present because it is on the linked map, though not on the map
            // in view.
            Assert.True(map.isCameraPresent(Cam(nvr, 1)));
            Assert.False(map.isCameraInCurrMap(Cam(nvr, 1)));

            // Show/Edit Linked Map opens the lower map with its camera.
            Click("mnuEditLinkedMap");
            // Opening the linked map makes the map holding the camera the current one.
            Assert.Equal(map.findMapId(Cam(nvr, 1)), map.getCurrentMapId());
            Assert.True(map.isCameraInCurrMap(Cam(nvr, 1)));
        }

        /// <summary>Presses the left button on a control and moves the mouse on it, as a drag starts, with the pointer
        /// at (x, y) of the map, where the drag drops once, as the button's release does (the source is asked again as
        /// later replies of the map come in), and waits until the drop has landed: the map may handle the drop message
        /// after DoDragDrop has returned. Returns whether another drag started after the drop had landed (asked by
        /// moving the pointer, and cancelled).</summary>
        private bool Drag(Control source, string down, string move, int x, int y)
        {
            PictureBox pic = F<PictureBox>("picMap");
            // The pointer is moved to the target first, so the drop lands at (x, y) of the map.
            Cursor.Position = pic.PointToScreen(new Point(x, y));
            bool asked = false, dropped = false, again = false;
            DragEventHandler landed = (s, e) => dropped = true;
            QueryContinueDragEventHandler ask = (s, e) =>
            {
                again |= dropped;
                // The first query drops, and any query after the drop has landed cancels. Queries
                // in between continue, as later replies of the map arrive.
                e.Action = !asked ? DragAction.Drop : dropped ? DragAction.Cancel : DragAction.Continue;
                asked = true;
            };
            pic.DragDrop += landed;
            source.QueryContinueDrag += ask;
            // picLink gets the same handler, for drags whose source is picLink rather than the
            // control pressed.
            F<PictureBox>("picLink").QueryContinueDrag += ask;
            using (var nudge = new System.Windows.Forms.Timer { Interval = 100 })
            {
                // After the drop, the pointer flips its X by one pixel on each tick. That mouse
                // move would start a second drag if one were pending.
                nudge.Tick += (s, e) => { if (dropped) Cursor.Position = new Point(Cursor.Position.X ^ 1, Cursor.Position.Y); };
                nudge.Start();
                Call(down, source, new MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0));
                // The move with the left button held, 4 pixels from the press, starts the drag.
                Call(move, source, new MouseEventArgs(MouseButtons.Left, 0, 4, 4, 0));
                WaitFor(() => dropped);
            }
            pic.DragDrop -= landed;
            source.QueryContinueDrag -= ask;
            F<PictureBox>("picLink").QueryContinueDrag -= ask;
            return again;
        }

        [Fact]
        public void PlacedDevicesAndMapLinksAreDraggedWithTheMouse()
        {
            NewMap();
            Label camera = Place(Cam(nvr, 0), 50, 60);
            PictureBox pic = F<PictureBox>("picMap");

            Assert.False(Drag(camera, "lblMapTag_MouseDown", "lblMapTag_MouseMove", 200, 150));
            Assert.Equal(new Point(200, 150), camera.Location);
            // The drag updates the stored X of the DeviceInfo as well as the label's location.
            Assert.Equal(200, ((DeviceInfo)map.getCameras(map.getCurrentMapId())[Cam(nvr, 0)]).X);

            // A map link is dragged from the tool box onto the map, then moved on it.
            Assert.False(Drag(F<Label>("lblMapLink"), "lblMapLink_MouseDown", "lblMapLink_MouseMove", 300, 100));
            PictureBox link = pic.Controls.OfType<PictureBox>().Single();
            Assert.Equal(new Point(300, 100), link.Location);
            Assert.False(Drag(link, "picMapLink_MouseDown", "picMapLink_MouseMove", 100, 250));
            Assert.Equal(new Point(100, 250), link.Location);
        }

        private void SetMapName(string name)
        {
            F<TextBox>("txtMapName").Text = name;
            // Typing alone does not rename the map; the Leave handler applies the text.
            Call("txtMapName_Leave", map, EventArgs.Empty);
        }

        private static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            // Messages are pumped so timers, posted clicks and late drop messages run. The final
            // assert fails the test when 20 seconds pass without the condition.
            while (!condition() && DateTime.Now < end) { Application.DoEvents(); System.Threading.Thread.Sleep(20); }
            Assert.True(condition());
        }

        /// <summary>The camera's live video plays in 051's ViewControl (side panel) and in 024's openCameraCtrl in
        /// the hover window, with the NVR's address, index and name; stop and closing the window end the stream.</summary>
        [Fact]
        public void LiveVideoOfACameraGoesToThePanelAndToTheSpotWindow()
        {
            map.invokeLoadCamera_Click(this, EventArgs.Empty);
            DrareRa.ViewControl panel = F<DrareRa.ViewControl>("vcLiveVideo");
            Assert.False(panel.IsSlotFilled(0));
            Select(Cam(nvr, 0));
            Click("mnuLiveVideo");
            Assert.True(panel.IsSlotFilled(0));
            // The panel takes the camera's frame rate, which the test expects to be 20 here.
            Assert.Equal(20, panel.getCAM_FPS(0));
            Assert.Equal("Live Video: Camera 1", F<Label>("lbLiveVideo").Text);
            Assert.True(map.IsPlayingVideo);
            // LiveUids counts the NVR's open live streams. The test waits for a frame to arrive
            // and for exactly one stream.
            WaitFor(() => panel.getTridentMJPGImage(0) != null && nvr.LiveUids.Count == 1);
            F<ZButton.ZButton>("btnStop").PerformClick();
            Assert.False(map.IsPlayingVideo);
            // Stop must close the stream on the NVR side, taking the count back to 0.
            WaitFor(() => nvr.LiveUids.Count == 0);

            // In reader mode the mouse over a camera of the map shows it in the hover window.
            files.Enqueue(Picture("floor.png"));
            map.newMap();
            Place(Cam(nvr, 1), 50, 60);
            string file = Path.Combine(dir, prefix + "live.TMF");
            map.saveMap(file);
            // Reader mode turns a mouse move over a camera into showing it in the hover window.
            map.IsMapReader = true;
            // A move with no button pressed is a hover, not a drag.
            Call("lblMapTag_MouseMove", DeviceLabel(Cam(nvr, 1)), new MouseEventArgs(MouseButtons.None, 0, 1, 1, 0));
            Form spot = F<Form>("SpotWindow");
            Assert.True(spot.Visible);
            Assert.Equal("Camera 2", spot.Text);
            openCamCtrl.openCameraCtrl viewer = (openCamCtrl.openCameraCtrl)spot.Controls["openCamCtrl_Spot"];
            // The viewer gets the zero-based index as text, so "1" for Camera 2.
            Assert.Equal(new[] { nvr.Address, "1", "Camera 2" }, new[] { viewer.NVR_IPADDR, viewer.CAM_INDEX, viewer.CAM_NAME });
            WaitFor(() => viewer.getCurrentDispFrame() != null && nvr.LiveUids.Count == 1);
            map.closeSpotWindow();
            Assert.False(spot.Visible);
            WaitFor(() => nvr.LiveUids.Count == 0);
        }

        [Fact]
        public void AlertsChangeTheCameraIconUntilCleared()
        {
            NewMap();
            Label camera = Place(Cam(nvr, 0), 50, 60);

            Assert.True(map.displayAlert(Cam(nvr, 0), true));
            Assert.Same(F<Image>("imgN_ALERTCAMERA"), camera.Image);
            // displayAlert returns false for a camera that is not placed on the map.
            Assert.False(map.displayAlert(Cam(nvr, 1), true));
            // displayNoAlert puts every alerted camera back on its normal icon.
            map.displayNoAlert();
            Assert.Same(F<Image>("imgN_CAMERA"), camera.Image);
        }

        [Fact]
        public void DoorCommandsRaiseOnAccessControlCommandUnlessTheDoorIsAlreadyThere()
        {
            NewMap();
            Label door = Place(Controller + "-0", 80, 80);
            List<AccessControlCommandEventArgs> commands = new List<AccessControlCommandEventArgs>();
            map.OnAccessControlCommand += (s, e) => commands.Add((AccessControlCommandEventArgs)e);

            Select(Controller + "-0");
            Click("mnuItemOpen_Door");
            Assert.Equal(Enum_Access_Control_Cmds.OPEN_DOOR, commands.Single().access_cmd);
            Assert.Equal(Controller + "-0", commands.Single().doorReaderInfo.DeviceId);

            // The controller reports the door open: the map shows it, and a second Open is refused.
            map.updateAccessDeviceImage(Controller + "-0", com.mivibex.BeltaLin.MiviBexAccessCtrlManager.Enum_AccessActions.OPEN_DOOR);
            Assert.Same(F<Image>("img_DOORUNLOCKED"), door.Image);
            Click("mnuItemOpen_Door");
            // A second Open on an open door raises no event and shows a message box instead.
            Assert.Single(commands);
            Assert.Equal("Door is already open", boxes.Last());

            // Lockdown of every door of the controller, from the controller's node.
            Click("mnuItemClose_Door");
            Assert.Equal(Enum_Access_Control_Cmds.CLOSE_DOOR, commands.Last().access_cmd);
            // A report under the controller's IP updates every door of that controller, including
            // the placed door's icon.
            map.updateAccessDeviceImage(Controller, com.mivibex.BeltaLin.MiviBexAccessCtrlManager.Enum_AccessActions.CLOSE_ALL_DOORS_STEADY);
            Assert.Same(F<Image>("img_DOORLOCKED"), door.Image);
            ZTreeView tree = F<ZTreeView>("treeCamera");
            // Nodes[1] is the Access Controllers group, and its first child is the controller.
            tree.SelectedNode = tree.Nodes[1].Nodes[0];
            Click("mnuItmCloseAllDoors");
            // Close All is refused because the doors are already locked down, so no third command
            // is raised.
            Assert.Equal(2, commands.Count);
            Assert.Equal("All doors are already locked down", boxes.Last());
            Click("mnuItmOpenAllDoors");
            Assert.Equal(Enum_Access_Control_Cmds.OPEN_ALL_DOORS, commands.Last().access_cmd);
            // Open All names the controller through the event's door reader, not a single door.
            Assert.Equal(Controller, commands.Last().doorReaderInfo.ControllerIP);
        }

        [Fact]
        public void CamerasAreAssociatedWithADoorReaderThroughLocalManager()
        {
            int port = NvrServer.FreePort();
            using (RemotingHost.Host host = RemotingHost.Host.Start(port))
            {
                // LocalManager connects to the remoting host started on the free port.
                // dettachHandler runs in the finally block before the host is disposed.
                LocalManager manager = new LocalManager("127.0.0.1", port, "127.0.0.1", port);
                try
                {
                    map.LocalMgr = manager;
                    map.invokeLoadCamera_Click(this, EventArgs.Empty);
                    Select(Controller + "-1");
                    // In the dialog: check Camera 2, Add as primary, Done.
                    forms.Enqueue(dialog =>
                    {
                        ZTreeViewSearch.ztvSearchCtrl cams = (ZTreeViewSearch.ztvSearchCtrl)dialog.Controls.Find("TreeviewCam", true).Single();
                        cams.ZTreeView1.Nodes[0].Nodes.Cast<TreeNode>().Single(n => n.Text == "Camera 2").Checked = true;
                        ((Button)dialog.Controls.Find("addPrimaryCam", true).Single()).PerformClick();
                        ((Button)dialog.Controls.Find("btnDone", true).Single()).PerformClick();
                    });
                    Click("mnuItmAssocCams");

                    // The association is stored under the door reader's id, with the primary
                    // camera as srcDevice.
                    CameraDoorReaderAssocInfo assoc = (CameraDoorReaderAssocInfo)manager.getDeviceAssocInfo(Controller + "-1");
                    Assert.Equal(Cam(nvr, 1), assoc.srcDevice.DeviceId);
                    Assert.Equal("Door 2", assoc.targetDevice.DeviceName);
                }
                finally
                {
                    manager.dettachHandler();
                }
            }
        }

        [Fact]
        public void SecondaryCamerasAreAddedToANewAssociation()
        {
            int port = NvrServer.FreePort();
            using (RemotingHost.Host host = RemotingHost.Host.Start(port))
            {
                LocalManager manager = new LocalManager("127.0.0.1", port, "127.0.0.1", port);
                try
                {
                    map.LocalMgr = manager;
                    map.invokeLoadCamera_Click(this, EventArgs.Empty);
                    Select(Controller + "-0");
                    // In the dialog: Camera 2 as primary, then Camera 1 as secondary, Done.
                    forms.Enqueue(dialog =>
                    {
                        TreeNodeCollection cams = ((ZTreeViewSearch.ztvSearchCtrl)dialog.Controls.Find("TreeviewCam", true).Single()).ZTreeView1.Nodes[0].Nodes;
                        cams.Cast<TreeNode>().Single(n => n.Text == "Camera 2").Checked = true;
                        ((Button)dialog.Controls.Find("addPrimaryCam", true).Single()).PerformClick();
                        cams.Cast<TreeNode>().Single(n => n.Text == "Camera 1").Checked = true;
                        ((Button)dialog.Controls.Find("addSecondaryCams", true).Single()).PerformClick();
                        ((Button)dialog.Controls.Find("btnDone", true).Single()).PerformClick();
                    });
                    Click("mnuItmAssocCams");

                    CameraDoorReaderAssocInfo assoc = (CameraDoorReaderAssocInfo)manager.getDeviceAssocInfo(Controller + "-0");
                    // Camera 1 was added as secondary, so it is the only entry in lSecondaryCams.
                    Assert.Equal(new[] { Cam(nvr, 0) }, assoc.lSecondaryCams.Select(c => c.DeviceId));
                }
                finally
                {
                    manager.dettachHandler();
                }
            }
        }

        [Fact]
        public void ChosenIconLibraryRedrawsTheMap()
        {
            NewMap();
            Label camera = Place(Cam(nvr, 0), 50, 60);
            string file = Path.Combine(dir, prefix + "lib.TMF");
            map.saveMap(file);
            // Saving and reloading makes the map's labels the loaded ones that the library change
            // must redraw.
            map.loadMap(file);

            forms.Enqueue(dialog =>
            {
                ((RadioButton)dialog.Controls["rdoLib2"]).Checked = true;
                ((Button)dialog.Controls["btnOK"]).PerformClick();
            });
            // OK with Lib2 returns Lib2 and redraws the placed labels with that library's icon.
            Assert.Equal(EImageLib.Lib2, map.chooseImageLibrary());

            // The camera label's pixel is the expected pixel of the Lib2 icon.
            Assert.Equal(Color.FromArgb(0x8b, 0x5a, 0x2b), Pixel(DeviceLabel(Cam(nvr, 0)).Image));
            forms.Enqueue(dialog => ((Button)dialog.Controls["btnCancel"]).PerformClick());
            // Cancel leaves the current library unchanged, so Lib2 is returned again.
            Assert.Equal(EImageLib.Lib2, map.chooseImageLibrary());
        }
    }
}
