/*
 * Handler type for cameraSelected, taking monitor, slot, camera ID string and InterfaceTo by
 * reference, in that order.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_cameraSelectedEventHandler([In, Out] ref short monitorNo, [In, Out] ref short camSlot, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string cameraId, [In, Out] ref short InterfaceTo);
}
