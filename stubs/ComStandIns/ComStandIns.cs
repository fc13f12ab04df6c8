// ComStandIns: stand-ins for two COM servers that are outside the project, VelnerioCommon (the ValroRix
// type library: positions, stream infos, date/time) and the VDB stream reader (the MelroVik type library),
// and the launcher that starts DlgVerifyCtrl.exe with them. There is no COM under Mono: Register() adds an
// object-creation callback for each coclass to Mono's ExtensibleClassFactory table, so that `new XxxClass()`
// in the interop code gets a COM interface of a managed stand-in instead of calling ole32.
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ComStandIns
{
    public static class ComServers
    {
        public static void Register()
        {
            Hashtable callbacks = (Hashtable)typeof(ExtensibleClassFactory)
                .GetField("hashtable", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            Add(callbacks, typeof(ValroRix.VelnerioVDBPositionClass), typeof(ValroRix.IVelnerioVDBPosition), () => new VDBPosition());
            Add(callbacks, typeof(ValroRix.VelnerioVDBImageInfoClass), typeof(ValroRix.IVelnerioVDBImageInfo), () => new VDBImageInfo());
            Add(callbacks, typeof(ValroRix.VelnerioVDBAudioInfoClass), typeof(ValroRix.IVelnerioVDBAudioInfo), () => new VDBAudioInfo());
            Add(callbacks, typeof(ValroRix.VelnerioVDBTextInfoClass), typeof(ValroRix.IVelnerioVDBTextInfo), () => new VDBTextInfo());
            Add(callbacks, typeof(ValroRix.VelnerioDateTimeClass), typeof(ValroRix.IVelnerioDateTime), () => new VelnerioDateTime());
            Add(callbacks, typeof(MelroVik.VelnerioVDBStreamImpClass), typeof(MelroVik.IVelnerioVDBStreamImp), () => new VDBStreamReader());
            Add(callbacks, typeof(MelroVik.VelnerioVDBStreamInfoClass), typeof(MelroVik.IVelnerioVDBStreamInfo), () => new VDBStreamInfo());
        }

        private static void Add(Hashtable callbacks, Type coclass, Type itf, Func<object> create)
        {
            callbacks[coclass] = new ObjectCreationDelegate(aggregator =>
            {
                object standIn = create();
                IntPtr unknown = Marshal.GetComInterfaceForObject(standIn, itf);
                // Mono frees the COM wrapper of a stand-in when it finalizes it; at the unload of an AppDomain it
                // finalizes every object at once, and an interop object released after that would crash.
                GC.SuppressFinalize(standIn);
                return unknown;
            });
        }

        /// <summary>The launcher: ComStandIns.exe [program.exe [args]], by default DlgVerifyCtrl.exe beside it.</summary>
        [STAThread]
        public static int Main(string[] args)
        {
            Register();
            string exe = args.Length > 0 ? args[0] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DlgVerifyCtrl.exe");
            return AppDomain.CurrentDomain.ExecuteAssembly(exe, args.Skip(1).ToArray());
        }
    }
}
