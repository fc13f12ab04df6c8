/*
 * Handler type for slotSelected, taking the camera slot and InterfaceTo as shorts by reference.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_slotSelectedEventHandler([In, Out] ref short camSlot, [In, Out] ref short InterfaceTo);
}
