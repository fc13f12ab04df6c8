using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Mivibex.Controls;

namespace Examples
{
    /// <summary>Examples.exe MivibexControls [search pattern]: the camera tree filled with one NVR and its
    /// cameras; right-click a camera for a video request (printed), the pattern's matches are shown in
    /// red, and "Appearance" switches between the drawn and the plain tree.</summary>
    public static class MivibexControls
    {
        public static void Run(string[] args)
        {
            var form = new Form { Text = "uctrlZTreeViewBtn", ClientSize = new Size(262, 300) };
            var tree = new uctrlZTreeViewBtn { Dock = DockStyle.Fill };
            var look = new Button { Text = "Appearance", Dock = DockStyle.Bottom };
            look.Click += (s, e) => tree.changeTreeViewAppearance();
            form.Controls.Add(tree);
            form.Controls.Add(look);
            tree.ContextMenuClick += (s, e) => Console.WriteLine(e.VideoRequestType + ": " + (e.RequestedVideo == null ? "-" : e.RequestedVideo.IPAddress + " camera " + e.RequestedVideo.CamIndex + " " + e.RequestedVideo.Name));
            form.Load += (s, e) =>
            {
                var nvr = new NodeInfo { Name = "NVR 127.0.0.1", IPAddress = "127.0.0.1", ImageIndex = 0 };
                string[] names = { "Lobby", "Yard", "Gate", "Car park" };
                for (int i = 0; i < names.Length; i++)
                    nvr.ChildNodes[names[i]] = new NodeInfo { Name = names[i], IPAddress = "127.0.0.1", CamIndex = i + 1, IsCamera = true, ImageIndex = 1,
                        CamType = (CameraType)(i % 3), RecordingStatus = (CameraRecordingStatus)(i % 4) };
                tree.AddNode(null, new Hashtable { { nvr.Name, nvr } });
                tree.TVCameraView.Nodes[0].Expand();
                tree.searchTreeView(args.Length > 0 ? args[0] : "^(Yard|Gate)$", false, false, false);
                tree.showCameraSelection("127.0.0.1", 1);
            };
            Application.Run(form);
        }
    }
}
