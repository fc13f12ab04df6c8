/*
 * Handler type for pelcoAlarmAcknowledged, taking the alarm ID and InterfaceTo as shorts by
 * reference.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KeyBdInterface
{
    [ComVisible(false)]
    public delegate void __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler([In, Out] ref short alarmId, [In, Out] ref short InterfaceTo);
}
