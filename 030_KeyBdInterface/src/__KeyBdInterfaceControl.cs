/*
 * Defines the outgoing event interface through which the control notifies clients. It has one
 * method per event, with DispIds 1 through 13. Each method's parameters match the delegate of the
 * same-named event on KeyBdInterfaceControlClass, and the two must stay in step.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System;

namespace KeyBdInterface
{
    /// <summary>
    /// InterfaceIsIDispatch means these methods are reached only through IDispatch::Invoke by
    /// DispId. The DispId numbers therefore matter, while member order does not affect any vtable.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("83174D37-5AE6-466F-BFBC-645B9F775B23")]
    public interface __KeyBdInterfaceControl
    {
        /// <summary>
        /// PreserveSig keeps the signature as written, with no HRESULT translation. The string
        /// arrives by reference, so a sink may change it.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void dataReceived([In, Out][MarshalAs(UnmanagedType.BStr)] ref string dataStr);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void monitorSelected([In, Out] ref short monitorNo, [In, Out] ref short InterfaceTo);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void slotSelected([In, Out] ref short camSlot, [In, Out] ref short InterfaceTo);

        /// <summary>
        /// Takes four by-reference arguments in this order: monitor, slot, camera ID as a BSTR,
        /// then InterfaceTo. A matching sink must use the same order.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void cameraSelected([In, Out] ref short monitorNo, [In, Out] ref short camSlot, [In, Out][MarshalAs(UnmanagedType.BStr)] ref string cameraId, [In, Out] ref short InterfaceTo);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ZOOMIN();

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ZOOMOUT();

        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void panRight();

        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void tiltUp();

        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void tiltDown();

        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void panLeft();

        /// <summary>
        /// Carries a single salvo ID short, passed by reference.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void salvoSelected([In, Out] ref short salvoId);

        /// <summary>
        /// Alarm events 12 and 13 take the same pair of shorts, alarm ID then InterfaceTo, both by
        /// reference.
        /// </summary>
        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void pelcoAlarmTriggered([In, Out] ref short alarmId, [In, Out] ref short InterfaceTo);

        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void pelcoAlarmAcknowledged([In, Out] ref short alarmId, [In, Out] ref short InterfaceTo);
    }
}
