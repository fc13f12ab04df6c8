using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NvrStandIn;
using openCamCtrl;
using PelneMex;
using PelneMex.VideoControls;
using Xunit;

namespace CSharp.Tests
{
    public class SyncPlaybackTests
    {
        private static void Pump(int ms)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(10); }
        }

        private static void WaitFor(Func<bool> condition, int ms = 20000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) Pump(20);
            Assert.True(condition());
        }

        private static T Field<T>(SyncPlayback sp, string name)
        {
            return (T)typeof(SyncPlayback).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(sp);
        }

        /// <summary>The tiles, in slot order, as the control placed them.</summary>
        private static openCameraCtrl[] Tiles(SyncPlayback sp)
        {
            return sp.Controls.OfType<openCameraCtrl>().OrderBy(t => (int)t.Tag).ToArray();
        }

        private static SyncPlayback Show(Form form)
        {
            CommonLib.Encrypted(false);
            var sp = new SyncPlayback { Size = new Size(800, 600) };
            form.ClientSize = sp.Size;
            form.Controls.Add(sp);
            form.Show();
            return sp;
        }

        private static void Load(SyncPlayback sp, NvrServer nvr, short slot, int cam, bool sync)
        {
            sp.init(slot, nvr.Address, cam, nvr.Cameras[cam].Name, "", "NVR", nvr.User, nvr.Password, sync, false, false, 0,
                CommonLib.VideoCodec.MJPEG, "");
        }

        [Fact]
        public void LayoutsPlaceOneTileASlotSideBySide()
        {
            using (var form = new Form())
            {
                var sp = Show(form);
                foreach (short n in new short[] { 1, 2, 4, 9, 16 })
                {
                    sp.createLayout(n, false);
                    Pump(50);
                    var tiles = Tiles(sp).Where(t => t.Visible).ToArray();
                    Assert.Equal(n, (int)sp.TotalCameras);
                    Assert.Equal(n, tiles.Length);
                    for (int i = 0; i < tiles.Length; i++)
                        for (int j = i + 1; j < tiles.Length; j++)
                            Assert.False(tiles[i].Bounds.IntersectsWith(tiles[j].Bounds), "tiles " + i + " and " + j + " overlap");
                }
                sp.createLayout(0, false);
                Assert.Empty(Tiles(sp));
            }
        }
    }
}
