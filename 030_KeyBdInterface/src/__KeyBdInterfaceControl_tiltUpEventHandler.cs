using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    /// <summary>
    /// Handler for a tilt-up key. It takes no arguments.
    /// </summary>
    [ComVisible(false)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public delegate void __KeyBdInterfaceControl_tiltUpEventHandler();
}
