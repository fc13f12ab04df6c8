// Interop.NVRAVIEXPORTCOMLib: the interop declaration (tlbimp style) of the AVI export COM server that 056's
// VideoJoinerUsrCtrl creates. Only the members 056 calls are
// declared, and the GUIDs are this declaration's own. There is no COM under Mono: ../AviExport plugs a managed
// stand-in in behind `new VelnerioAVIExport()`. Mono does not hand an event's add/remove on a coclass to an
// event provider, so the event interface is declared as a COM interface that the stand-in implements.
namespace NVRAVIEXPORTCOMLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Msg: 0 started, 1 completed, 2 progress (Data1 of Data2 done), 3 cancelled, 4 error.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IVelnerioAVIExportEvents_ProcessEventEventHandler(short Msg, int Data1, int Data2);

    [ComImport, Guid("84D07B8A-5E9A-4156-962F-D76DF58100FE"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _IVelnerioAVIExportEvents
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void ProcessEvent(short Msg, int Data1, int Data2);
    }

    [ComImport, Guid("3569E5C4-0D3A-4F8E-91B2-06D96B3109A8"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface IVelnerioAVIExport
    {
        [DispId(1)]
        int CallbackRate { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] set; }
        /// <summary>Starts converting SourceFile to DestinationFile and returns; ProcessEvent reports the run.</summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        void ExportFile([MarshalAs(UnmanagedType.BStr)] string SourceFile, [MarshalAs(UnmanagedType.BStr)] string DestinationFile);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        void Cancel();
    }

    [ComImport, Guid("083ED17B-074C-4993-ABCE-4E10408A468E"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _IVelnerioAVIExportEvents_Event
    {
        event _IVelnerioAVIExportEvents_ProcessEventEventHandler ProcessEvent;
    }

    [ComImport, Guid("3569E5C4-0D3A-4F8E-91B2-06D96B3109A8"), CoClass(typeof(VelnerioAVIExportClass))]
    public interface VelnerioAVIExport : IVelnerioAVIExport, _IVelnerioAVIExportEvents_Event
    {
    }

    [ComImport, Guid("98A5D337-5B58-45A4-A046-362531B90336"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("NVRAVIEXPORTCOMLib._IVelnerioAVIExportEvents\0\0")]
    public class VelnerioAVIExportClass : IVelnerioAVIExport, VelnerioAVIExport, _IVelnerioAVIExportEvents_Event
    {
        [DispId(1)]
        public virtual extern int CallbackRate { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(1)] set; }
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(2)]
        public virtual extern void ExportFile([MarshalAs(UnmanagedType.BStr)] string SourceFile, [MarshalAs(UnmanagedType.BStr)] string DestinationFile);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(3)]
        public virtual extern void Cancel();
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern event _IVelnerioAVIExportEvents_ProcessEventEventHandler ProcessEvent;
    }
}
