/*
 * Handler type for the argument-free panLeft event, hidden from COM.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_panLeftEventHandler();
}
