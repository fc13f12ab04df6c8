/*
 * Checks the camera and map data types. The NVR's camera list text is parsed into the current
 * server collection and into the older one, and the same 23-field format is expected to give the
 * same answers from both. A map collection holding a camera, a door reader, a link and a picture
 * makes a BinaryFormatter round trip. Camera/door-reader associations are compared by device ids,
 * and a site list is written and read as XML. Each test builds its own objects and shares only the
 * CamList text.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Xml.Serialization;
using LorlaTra;
using LorlaTra.CamData;
using LorlaTra.Map;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>The data of 042 LorlaTra, and the older camera data of 041 (compiled into MivibexLib).</summary>
    public class LorlaTraTests
    {
        // Two cameras in the NVR's getCamList form (23 "|"-separated fields a line), then a line
        // with a field missing.
        internal const string CamList =
            "Lobby|1|Axis|211|1|ON|640x480|0|1|1|PTZYES|MOTIONYES|15|30|00:40:8C:00:00:01|2|Indoor|0|1|0|60|30|640x480\n" +
            "Yard|2|Sony|RZ30|0|OFF|320x240|0|1|1|PTZNO|MOTIONNO|10|7|00:40:8C:00:00:02|1|Outdoor|0|0|0|0|5|320x240\n" +
            "Broken|3|Sony|RZ30|0|OFF|320x240|0|1|1|PTZNO|MOTIONNO|10|7|00:40:8C:00:00:03|1|Outdoor|0|0|0|0|5\n";

        [Fact]
        public void CameraListTextIsParsedIntoTheServerCollection()
        {
            var zerver = new ZerverCollectionInfo();
            // The cameras of the next call are filed under the IP that NewZerver registers here,
            // and every getter below asks by that IP.
            zerver.NewZerver("NVR one", "127.0.0.1", "00:11:22:33:44:55");
            zerver.NewCameras("127.0.0.1", CamList);

            // The total comes back as a string. Cameras are asked for as 1 and 2, which matches
            // both the line order and the second field of each line.
            Assert.Equal("2", zerver.getTotalCameras("127.0.0.1"));
            Assert.Equal("Lobby", zerver.getCameraName("127.0.0.1", 1));
            // The PTZYES and MOTIONYES fields of the Lobby line read as true. PTZNO on the Yard
            // line reads as false.
            Assert.True(zerver.getPTZStatus("127.0.0.1", 1));
            Assert.True(zerver.getMDStatus("127.0.0.1", 1));
            Assert.False(zerver.getPTZStatus("127.0.0.1", 2));
            // For Yard, "10" is the 13th field and "5" is the 22nd, so the frame rate and the
            // on-alert rate come from those positions.
            Assert.Equal("10", zerver.getFrameRate("127.0.0.1", 2));
            Assert.Equal("5", zerver.getOnAlertFPS("127.0.0.1", 2));
            Assert.Equal(false, zerver.IsCameraPresent("127.0.0.1", 3));
            // Renaming changes the stored camera, so the next read returns the new name.
            zerver.setCameraName("127.0.0.1", 2, "Back yard");
            Assert.Equal("Back yard", zerver.getCameraName("127.0.0.1", 2));
        }

        [Fact]
        public void OldCameraListTextIsParsedIntoTheOldServerCollection()
        {
            var zerver = new Mivibex.Lib.CamData.ZerverCollectionInfo();
            zerver.NewZerver("NVR one", "127.0.0.1", "00:11:22:33:44:55");
            // The same text goes to the older Mivibex.Lib.CamData collection, which must split and
            // index the lines the same way.
            zerver.NewCameras("127.0.0.1", CamList);

            Assert.Equal("2", zerver.getTotalCameras("127.0.0.1"));
            Assert.Equal("Yard", zerver.getCameraName("127.0.0.1", 2));
            Assert.True(zerver.getPTZStatus("127.0.0.1", 1));
            Assert.Equal(false, zerver.IsCameraPresent("127.0.0.1", 3));
        }

        [Fact]
        public void MapHoldsDevicesAndSurvivesSerialization()
        {
            var cam = new CameraInfo { DeviceId = "cam-1", DeviceName = "Lobby", X = 10, Y = 20 };
            cam.setCameraIndex(1);
            var reader = new DoorReaderInfo { DeviceId = "door-1", DeviceName = "Front door", ControllerIP = "127.0.0.1", X = 30, Y = 40 };
            var map = new MapInfo();
            map.setMapIdentifier("floor1");
            map.setMapCaption("Floor 1");
            map.setMap(new Bitmap(8, 8));
            // Devices of both kinds share one SortedList keyed by DeviceId. Readers cast each
            // value to DeviceInfo and ask its type.
            map.setDevices(new SortedList { { cam.DeviceId, cam }, { reader.DeviceId, reader } });
            var link = new MapLinkInfo();
            link.setLinkId("l1");
            link.setMapId("floor2");
            map.setMapLinks(new SortedList { { "l1", link } });
            var maps = new MapCollectionInfo();
            maps.setMainMapId("floor1");
            maps.setMapList(new Hashtable { { "floor1", map } });

            var stream = new MemoryStream();
            // Everything in the graph, including the Bitmap and both device kinds, must be
            // serializable for this to pass.
            new BinaryFormatter().Serialize(stream, maps);
            stream.Position = 0;
            var loaded = (MapCollectionInfo)new BinaryFormatter().Deserialize(stream);

            Assert.True(loaded.isMapPresent("floor1"));
            MapInfo floor = (MapInfo)loaded.getMapList()["floor1"];
            Assert.Equal(2, floor.getDevices().Count);
            Assert.Equal("Lobby", floor.getCamera("cam-1").DeviceName);
            Assert.Equal(1, floor.getCamera("cam-1").getCameraIndex());
            // After the round trip the door reader still reports its own device type, and it keeps
            // its coordinates.
            Assert.Equal(DeviceType.DoorReader, ((DeviceInfo)floor.getDevices()["door-1"]).GetDeviceType());
            Assert.Equal(40, ((DeviceInfo)floor.getDevices()["door-1"]).Y);
            Assert.Equal("floor2", ((MapLinkInfo)floor.getMapLinks()["l1"]).getMapId());
            Assert.Equal(new Size(8, 8), floor.getMap().Size);
        }

        [Fact]
        public void CameraDoorReaderAssociationsCompareByIds()
        {
            // Each call makes a new CameraInfo, so equality cannot rest on reference identity,
            // only on DeviceId.
            Func<string, CameraInfo> cam = id => new CameraInfo { DeviceId = id };
            var door = new DoorReaderInfo { DeviceId = "door-1" };
            var a = new CameraDoorReaderAssocInfo(cam("c1"), new List<CameraInfo> { cam("c2"), cam("c3") }, door);

            // The secondary cameras listed in the other order still compare equal. A missing
            // secondary camera or a different primary camera makes the associations unequal.
            Assert.Equal(a, new CameraDoorReaderAssocInfo(cam("c1"), new List<CameraInfo> { cam("c3"), cam("c2") }, door));
            Assert.NotEqual(a, new CameraDoorReaderAssocInfo(cam("c1"), new List<CameraInfo> { cam("c2") }, door));
            Assert.NotEqual(a, new CameraDoorReaderAssocInfo(cam("c2"), new List<CameraInfo> { cam("c2"), cam("c3") }, door));
            // ToString gives the primary camera's id.
            Assert.Equal("c1", a.ToString());
        }

        [Fact]
        public void SitesAreWrittenAndReadAsXml()
        {
            // The site is made with LoggedIn set to true.
            var sites = new SiteList(new Hashtable { { "HQ", new Site("HQ", "127.0.0.1", 9000, true) } });
            var xml = new XmlSerializer(typeof(SiteList));
            var text = new StringWriter();
            xml.Serialize(text, sites);
            // LoggedIn is not written to the XML, so it reads back as false below.
            Assert.DoesNotContain("LoggedIn", text.ToString());

            var loaded = (SiteList)xml.Deserialize(new StringReader(text.ToString()));
            Site site = Assert.Single(loaded.Sites);
            Assert.Equal("HQ", site.SiteName);
            Assert.Equal("127.0.0.1", site.SiteIP);
            Assert.Equal(9000, site.PortNo);
            Assert.False(site.LoggedIn);
        }
    }
}
