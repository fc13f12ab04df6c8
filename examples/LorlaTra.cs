/*
 * Parses an NVR camera list, one camera a line in 23 "|" fields, into two ZerverCollectionInfo
 * instances, the LorlaTra.CamData one and the Mivibex.Lib.CamData one, both under the same server
 * address, and prints both camera counts. The cameras found are then placed on a MapInfo together
 * with a door reader, all keyed by DeviceId in one SortedList. The first camera becomes the
 * primary of a camera/door-reader association, with the rest as its secondaries. Finally a
 * SiteList is written to the console as XML.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using LorlaTra;
using LorlaTra.CamData;
using LorlaTra.Map;

namespace Examples
{
    /// <summary>Examples.exe LorlaTra [camlist.txt]: an NVR camera list (the getCamList text, 23 "|" fields a
    /// line) parsed into ZerverCollectionInfo, both by 042 LorlaTra and by the older 041 classes in
    /// MivibexLib; the cameras and a door reader placed on a map, associated, and a site list as XML.</summary>
    public static class LorlaTra
    {
        public static void Run(string[] args)
        {
            // The built-in text holds two lines, so at most two cameras are found without a file.
            string text = args.Length > 0 ? File.ReadAllText(args[0]) :
                "Lobby|1|Axis|211|1|ON|640x480|0|1|1|PTZYES|MOTIONYES|15|30|00:40:8C:00:00:01|2|Indoor|0|1|0|60|30|640x480\n" +
                "Yard|2|Sony|RZ30|0|OFF|320x240|0|1|1|PTZNO|MOTIONNO|10|7|00:40:8C:00:00:02|1|Outdoor|0|0|0|0|5|320x240\n";
            var zervers = new ZerverCollectionInfo();
            // The server is registered first, and its cameras are then added under the same
            // address that every later lookup uses.
            zervers.NewZerver("NVR", "127.0.0.1", "00:11:22:33:44:55");
            zervers.NewCameras("127.0.0.1", text);
            var old = new Mivibex.Lib.CamData.ZerverCollectionInfo();
            old.NewZerver("NVR", "127.0.0.1", "00:11:22:33:44:55");
            old.NewCameras("127.0.0.1", text);
            Console.WriteLine(zervers.getZerverName("127.0.0.1") + ": " + zervers.getTotalCameras("127.0.0.1") + " cameras (041: " + old.getTotalCameras("127.0.0.1") + ")");

            var map = new MapInfo();
            map.setMapIdentifier("floor1");
            // The map needs its own device list before getDevices().Add works on it;
            // SortedList.Add throws on a duplicate key, so each DeviceId must be unique.
            map.setDevices(new SortedList());
            var cams = new List<CameraInfo>();
            foreach (short idx in new short[] { 1, 2 })
            {
                // IsCameraPresent returns an object that is cast to bool; an index with no camera
                // is skipped.
                if (!(bool)zervers.IsCameraPresent("127.0.0.1", idx)) continue;
                // Cameras are spread along X by index: camera 1 goes to 40 and camera 2 to 80,
                // both at Y 20.
                var cam = new CameraInfo { DeviceId = "cam" + idx, DeviceName = zervers.getCameraName("127.0.0.1", idx), X = 40 * idx, Y = 20 };
                cam.setCameraIndex(idx);
                cam.setPTZ(zervers.getPTZStatus("127.0.0.1", idx));
                cams.Add(cam);
                map.getDevices().Add(cam.DeviceId, cam);
                Console.WriteLine("camera " + idx + " " + cam.DeviceName + " " + zervers.getResolution("127.0.0.1", idx) + " @" + zervers.getFrameRate("127.0.0.1", idx) + " fps, PTZ " + cam.getPTZ());
            }
            var door = new DoorReaderInfo { DeviceId = "door1", DeviceName = "Front door", ControllerIP = "127.0.0.1" };
            map.getDevices().Add(door.DeviceId, door);
            // The SortedList enumerates in key order, so cam1, cam2 and door1 print in that order.
            foreach (DictionaryEntry d in map.getDevices())
                Console.WriteLine("on map " + map.getMapIdentifier() + ": " + ((DeviceInfo)d.Value).GetDeviceType() + " " + ((DeviceInfo)d.Value).DeviceName);
            // Without the guard, GetRange(1, Count - 1) on an empty list would be GetRange(1, -1)
            // and throw; with one camera it yields an empty secondary list.
            if (cams.Count > 0)
            {
                var assoc = new CameraDoorReaderAssocInfo(cams[0], cams.GetRange(1, cams.Count - 1), door);
                Console.WriteLine("door " + assoc.targetDevice.DeviceName + " watched by " + assoc + " and " + assoc.lSecondaryCams.Count + " more");
            }

            // The Hashtable is keyed by site name; the WriteLine after Serialize ends the line
            // after the XML.
            var sites = new SiteList(new Hashtable { { "HQ", new Site("HQ", "127.0.0.1", 9000, false) } });
            new XmlSerializer(typeof(SiteList)).Serialize(Console.Out, sites);
            Console.WriteLine();
        }
    }
}
