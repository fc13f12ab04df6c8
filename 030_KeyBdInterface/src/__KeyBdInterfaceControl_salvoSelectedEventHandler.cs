/*
 * Handler type for salvoSelected, receiving one short salvo ID by reference.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_salvoSelectedEventHandler([In, Out] ref short salvoId);
}
