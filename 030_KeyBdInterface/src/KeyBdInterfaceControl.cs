/*
 * Declares the keyboard control's coclass interface and an event interface with thirteen events,
 * then routes each event's add and remove to the add_ and remove_ methods of
 * __KeyBdInterfaceControl_EventProvider. Those methods hold all the locking, Advise and
 * helper-list logic, so the accessors here only forward. Every subscription to any of the thirteen
 * events gets its own sink helper and Advise cookie on one shared connection point.
 */
using System.Runtime.InteropServices;

namespace KeyBdInterface
{
    /// <summary>
    /// The coclass interface: it carries the IID of the default interface _KeyBdInterfaceControl,
    /// and `new KeyBdInterfaceControl()` creates a KeyBdInterfaceControlClass.
    /// </summary>
    [ComImport]
    [Guid("98B9F812-662B-4B6C-94FB-2874BAEC5043")]
    [CoClass(typeof(KeyBdInterfaceControlClass))]
    public interface KeyBdInterfaceControl : _KeyBdInterfaceControl, __KeyBdInterfaceControl_Event
    {
    }

    /// <summary>
    /// The events of __KeyBdInterfaceControl as .NET events; the runtime hands each add and remove
    /// on the coclass to a __KeyBdInterfaceControl_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__KeyBdInterfaceControl), typeof(__KeyBdInterfaceControl_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __KeyBdInterfaceControl_Event
    {
        /// <summary>
        /// Each event has its own handler type, and each helper the provider creates stores exactly
        /// one of them.
        /// </summary>
        event __KeyBdInterfaceControl_dataReceivedEventHandler dataReceived;
        event __KeyBdInterfaceControl_monitorSelectedEventHandler monitorSelected;
        event __KeyBdInterfaceControl_slotSelectedEventHandler slotSelected;
        event __KeyBdInterfaceControl_cameraSelectedEventHandler cameraSelected;
        event __KeyBdInterfaceControl_ZOOMINEventHandler ZOOMIN;
        event __KeyBdInterfaceControl_ZOOMOUTEventHandler ZOOMOUT;
        event __KeyBdInterfaceControl_panRightEventHandler panRight;
        event __KeyBdInterfaceControl_tiltUpEventHandler tiltUp;
        event __KeyBdInterfaceControl_tiltDownEventHandler tiltDown;
        event __KeyBdInterfaceControl_panLeftEventHandler panLeft;
        event __KeyBdInterfaceControl_salvoSelectedEventHandler salvoSelected;
        event __KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler pelcoAlarmTriggered;
        event __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler pelcoAlarmAcknowledged;
    }

    /// <summary>
    /// The provider's add_ and remove_ methods are the accessors of the events above.
    /// </summary>
    internal sealed partial class __KeyBdInterfaceControl_EventProvider
    {
        /// <summary>
        /// These are explicit implementations, so the events are reachable only through a
        /// __KeyBdInterfaceControl_Event reference, while add_dataReceived and remove_dataReceived
        /// stay public. Removing a handler that was never added does nothing, because the remove_
        /// method finds no match.
        /// </summary>
        event __KeyBdInterfaceControl_dataReceivedEventHandler __KeyBdInterfaceControl_Event.dataReceived { add { add_dataReceived(value); } remove { remove_dataReceived(value); } }
        event __KeyBdInterfaceControl_monitorSelectedEventHandler __KeyBdInterfaceControl_Event.monitorSelected { add { add_monitorSelected(value); } remove { remove_monitorSelected(value); } }
        event __KeyBdInterfaceControl_slotSelectedEventHandler __KeyBdInterfaceControl_Event.slotSelected { add { add_slotSelected(value); } remove { remove_slotSelected(value); } }
        event __KeyBdInterfaceControl_cameraSelectedEventHandler __KeyBdInterfaceControl_Event.cameraSelected { add { add_cameraSelected(value); } remove { remove_cameraSelected(value); } }
        event __KeyBdInterfaceControl_ZOOMINEventHandler __KeyBdInterfaceControl_Event.ZOOMIN { add { add_ZOOMIN(value); } remove { remove_ZOOMIN(value); } }
        event __KeyBdInterfaceControl_ZOOMOUTEventHandler __KeyBdInterfaceControl_Event.ZOOMOUT { add { add_ZOOMOUT(value); } remove { remove_ZOOMOUT(value); } }
        event __KeyBdInterfaceControl_panRightEventHandler __KeyBdInterfaceControl_Event.panRight { add { add_panRight(value); } remove { remove_panRight(value); } }
        event __KeyBdInterfaceControl_tiltUpEventHandler __KeyBdInterfaceControl_Event.tiltUp { add { add_tiltUp(value); } remove { remove_tiltUp(value); } }
        event __KeyBdInterfaceControl_tiltDownEventHandler __KeyBdInterfaceControl_Event.tiltDown { add { add_tiltDown(value); } remove { remove_tiltDown(value); } }
        event __KeyBdInterfaceControl_panLeftEventHandler __KeyBdInterfaceControl_Event.panLeft { add { add_panLeft(value); } remove { remove_panLeft(value); } }
        event __KeyBdInterfaceControl_salvoSelectedEventHandler __KeyBdInterfaceControl_Event.salvoSelected { add { add_salvoSelected(value); } remove { remove_salvoSelected(value); } }
        event __KeyBdInterfaceControl_pelcoAlarmTriggeredEventHandler __KeyBdInterfaceControl_Event.pelcoAlarmTriggered { add { add_pelcoAlarmTriggered(value); } remove { remove_pelcoAlarmTriggered(value); } }
        /// <summary>
        /// A new event needs a declaration in __KeyBdInterfaceControl_Event, a forwarding line
        /// here, an add_ and remove_ pair in the provider, and its own delegate field on
        /// __KeyBdInterfaceControl_SinkHelper.
        /// </summary>
        event __KeyBdInterfaceControl_pelcoAlarmAcknowledgedEventHandler __KeyBdInterfaceControl_Event.pelcoAlarmAcknowledged { add { add_pelcoAlarmAcknowledged(value); } remove { remove_pelcoAlarmAcknowledged(value); } }
    }
}
