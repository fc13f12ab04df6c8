/*
 * Handler type for dataReceived, where the BSTR data string arrives by reference.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_dataReceivedEventHandler([In, Out][MarshalAs(UnmanagedType.BStr)] ref string dataStr);
}
