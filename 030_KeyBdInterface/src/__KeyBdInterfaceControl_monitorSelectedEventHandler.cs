/*
 * Handler type for monitorSelected, taking the monitor number and InterfaceTo as shorts by
 * reference.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_monitorSelectedEventHandler([In, Out] ref short monitorNo, [In, Out] ref short InterfaceTo);
}
