using System;
using System.Collections;
using IVM_Commn.NS_Videowall;

namespace Examples
{
    /// <summary>Examples.exe IVMCommnNSVideowall [camera ...]: a video-wall camera group of the given
    /// cameras (one slot each), its group line, and a sequence that shows it, carried by a command.</summary>
    public static class IVMCommnNSVideowall
    {
        public static void Run(string[] args)
        {
            if (args.Length == 0) args = new[] { "Door", "Desk", "Gate" };
            var grp = new camGrpRecIVM { mCAMERA_GROUP_NAME = "Lobby", mTOTAL_SLOTS = "4", mCAMERA_LAYOUT = "2x2", mDESCRIPTION = "front" };
            for (int i = 0; i < args.Length; i++)
            {
                var cam = new camRecIVM { mSLOT_NUM = i.ToString(), mVZ_NAME = "nvr1", mVZ_IPADDR = "127.0.0.1", mCAMERA_NAME = args[i], mCAMERA_INDEX = (i + 1).ToString() };
                string slot = cam.mSLOT_NUM;
                grp.addCameraToGroup(ref cam, ref slot);
            }
            Console.WriteLine("group line: " + grp.constructCameraGroupLine());
            Console.WriteLine("slot 1: " + grp.getCameraDetailsBySlotNumAsPosition(1)?.mCAMERA_NAME);

            var seq = new ZSequenceIVM("Night", 1);
            seq.AddView(grp, 30);
            var cmd = new VW_Command { mCmdID = 24, mparams = seq };  // 24: add a sequence
            foreach (DictionaryEntry view in ((ZSequenceIVM)cmd.mparams).getViewsDwellTimesLookup())
                Console.WriteLine("command " + cmd.mCmdID + ": monitor " + seq.getMonitorID() + " shows " + view.Key + " for " + ((ViewsDwellTimesStructIVM)view.Value).dwellTime + " s");
        }
    }
}
