#pragma warning disable 1591

namespace ValroRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>The VDBStreamTypes enumeration.</summary>
    public enum VDBStreamTypes
    {
        /// <summary>
        /// These values are the integers passed as lStreamType to the position and clip methods.
        /// They must stay the same as the copy in __MIDL___MIDL_itf_VelnerioCommon_0000_0267_0001 and
        /// in the component.
        /// </summary>
        eVDBVideoStream = 0,
        eVDBAudioStream = 1,
        eVDBTextStream = 2,
    }
    
    /// <summary>The VelnerioTimerErrorConstants enumeration.</summary>
    public enum VelnerioTimerErrorConstants
    {
        /// <summary>
        /// Both values are negative because COM failure codes have the high bit set. When compared
        /// with an int HRESULT, they count as failures. The two values are consecutive.
        /// </summary>
        NTLXTIMER_E_DUPLICATED = -2147217392,
        NTLXTIMER_E_NEGATIVE = -2147217391,
    }
    
    /// <summary>The VelnerioDateTimeClass coclass.</summary>
    [ComImport, Guid("B95825C5-EF7C-11D1-9905-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class VelnerioDateTimeClass : VelnerioDateTime, IVelnerioDateTime
    {
        /// <summary>The GetMaxTime method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void GetMaxTime(out int lDateTime);
        
        /// <summary>The GetMinTime method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void GetMinTime(out int lDateTime);
        
        /// <summary>The FormatLocal24HourDateTime method.</summary>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void FormatLocal24HourDateTime([MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The FormatLocal24HourTime method.</summary>
        /// <param name="bstrTime">The bstrTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void FormatLocal24HourTime([MarshalAs(UnmanagedType.BStr)] out string bstrTime);
        
        /// <summary>The FormatLocal method.</summary>
        /// <param name="bstrFormat">The bstrFormat parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void FormatLocal([In, MarshalAs(UnmanagedType.BStr)] ref string bstrFormat, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The SetToCurrentLocal method.</summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void SetToCurrentLocal();
        
        /// <summary>The SetToCurrentUTC method.</summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void SetToCurrentUTC();
        
        /// <summary>The FormatRemote24HourDateTime method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void FormatRemote24HourDateTime([In] int lTime, [In] int lTimezone, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The FormatRemote24HourTime method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void FormatRemote24HourTime([In] int lTime, [In] int lTimezone, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The FormatRemote method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="bstrFormat">The bstrFormat parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void FormatRemote([In] int lTime, [In] int lTimezone, [In, MarshalAs(UnmanagedType.BStr)] ref string bstrFormat, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The GetZoneDeltaTime method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimeDelta">The lTimeDelta parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern void GetZoneDeltaTime([In] int lTime, out int lTimeDelta);
        
        /// <summary>The ConvertLocalToGmt method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern void ConvertLocalToGmt(out int lDateTime);
        
        /// <summary>The Reset method.</summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void Reset();
        
        /// <summary>The ConvertGmtToLocal method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern void ConvertGmtToLocal(out int lDateTime);
        
        /// <summary>The ConvertGMTToTZ method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(17)]
        public virtual extern void ConvertGMTToTZ([In] int lTime, [In] int lTimezone, out int lDateTime);
        
        /// <summary>The GetTime method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(18)]
        public virtual extern void GetTime(out int lDateTime);
        
        /// <summary>The SetDateTime method.</summary>
        /// <param name="nYear">The nYear parameter.</param>
        /// <param name="nMonth">The nMonth parameter.</param>
        /// <param name="nDay">The nDay parameter.</param>
        /// <param name="nHour">The nHour parameter.</param>
        /// <param name="nMin">The nMin parameter.</param>
        /// <param name="nSec">The nSec parameter.</param>
        /// <param name="nDST">The nDST parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(19)]
        public virtual extern void SetDateTime(int nYear, int nMonth, int nDay, int nHour, int nMin, int nSec, int nDST);
    }
    
    /// <summary>The VelnerioDateTime coclass.</summary>
    [ComImport, Guid("B9582500-EF7C-11D1-9905-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioDateTime : IVelnerioDateTime
    {
    }
    
    /// <summary>The IVelnerioTimer interface.</summary>
    [ComImport, Guid("C073A480-8899-11D2-B392-00A0240D6653"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioTimer
    {
        /// <summary>The Set method.</summary>
        /// <param name="lInterval">The lInterval parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(1)]
        int Set([In] int lInterval);
        
        /// <summary>The Kill method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [DispId(2)]
        void Kill([In] int lID);
        
        /// <summary>The Suspend method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [DispId(3)]
        void Suspend([In] int lID);
        
        /// <summary>The Resume method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [DispId(4)]
        void Resume([In] int lID);
        
        /// <summary>The Reset method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [DispId(5)]
        void Reset([In] int lID);
        
        /// <summary>The Renew method.</summary>
        /// <param name="lID">The lID parameter.</param>
        /// <param name="lInterval">The lInterval parameter.</param>
        [DispId(6)]
        void Renew([In] int lID, [In] int lInterval);
    }
    
    /// <summary>The _IVelnerioTimerEvents interface.</summary>
    [ComImport, Guid("C073A4A9-8899-11D2-B392-00A0240D6653"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _IVelnerioTimerEvents
    {
        /// <summary>The OnTimer method.</summary>
        /// <param name="lID">The lID parameter.</param>
        /// <param name="lDuration">The lDuration parameter.</param>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnTimer([In] int lID, [In] int lDuration);
    }
    
    /// <summary>The VelnerioTimerClass coclass.</summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("C073A497-8899-11D2-B392-00A0240D6653"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces(typeof(ValroRix._IVelnerioTimerEvents))]
    public class VelnerioTimerClass : VelnerioTimer, IVelnerioTimer, _IVelnerioTimerEvents_Event
    {
        /// <summary>The Set method.</summary>
        /// <param name="lInterval">The lInterval parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern int Set([In] int lInterval);
        
        /// <summary>The Kill method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void Kill([In] int lID);
        
        /// <summary>The Suspend method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void Suspend([In] int lID);
        
        /// <summary>The Resume method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void Resume([In] int lID);
        
        /// <summary>The Reset method.</summary>
        /// <param name="lID">The lID parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void Reset([In] int lID);
        
        /// <summary>The Renew method.</summary>
        /// <param name="lID">The lID parameter.</param>
        /// <param name="lInterval">The lInterval parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void Renew([In] int lID, [In] int lInterval);
        
        /// <summary>OnTimer event</summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event ValroRix._IVelnerioTimerEvents_OnTimerEventHandler OnTimerEvent;
    }
    
    /// <summary>The VelnerioTimer coclass.</summary>
    [ComImport, Guid("C073A4A6-8899-11D2-B392-00A0240D6653"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioTimer
    {
    }
    
    /// <summary>Event interface _IVelnerioTimerEvents_Event</summary>
    [ComEventInterface(typeof(ValroRix._IVelnerioTimerEvents), typeof(ValroRix._IVelnerioTimerEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IVelnerioTimerEvents_Event
    {
        /// <summary>OnTimer event</summary>
        event ValroRix._IVelnerioTimerEvents_OnTimerEventHandler OnTimerEvent;
    }
    
    /// <summary>
    /// EventProvider implementation for the event source interface/dispinterface - _IVelnerioTimerEvents_Event
    /// </summary>
    internal class _IVelnerioTimerEvents_EventProvider : ValroRix._IVelnerioTimerEvents_Event
    {
        /// <summary>
        /// Holds a connection point only between InitConnectionPoint and ReleaseConnectionPoint; it
        /// is null at other times. Because every AdviseSink and UnadviseSink call writes this one
        /// field, those calls must not overlap on the same provider, or one call could release or
        /// null the connection point another is still using.
        /// </summary>
        private UCOMIConnectionPoint mConnectionPoint;
        
        /// <summary>
        /// One sink helper per handler added, in the order added. The same delegate added twice
        /// gives two helpers with two separate cookies. Each remove drops only the first match, so
        /// it takes two removes to detach both.
        /// </summary>
        private System.Collections.ArrayList mEventSinkHelpers = new System.Collections.ArrayList();
        
        private object mEventSource;
        
        public _IVelnerioTimerEvents_EventProvider(object eventSource)
        {
            // The source is stored without any check. It is cast to a connection point container
            // only when a handler is first added or removed. A source that is not such a container
            // therefore fails then, with an InvalidCastException, and not here.
            this.mEventSource = eventSource;
        }
        
        /// <summary>
        /// Custom accessors are needed because each managed handler becomes its own COM sink with
        /// its own cookie. A plain delegate field would never reach the COM source.
        /// </summary>
        public event ValroRix._IVelnerioTimerEvents_OnTimerEventHandler OnTimerEvent
        {
            add
            {
                // The handler is set on the helper before Advise, because the source may call
                // OnTimer as soon as the sink is advised. A null mhandler at that point would
                // throw inside the callback.
                ValroRix._IVelnerioTimerEvents_SinkHelper tmp = new ValroRix._IVelnerioTimerEvents_SinkHelper();
                tmp.mhandler = value;
                // The helper is added to the list only after Advise returns. If Advise throws,
                // nothing is recorded, and a later remove of the same handler finds no match and
                // does nothing.
                tmp.mdwCookie = this.AdviseSink(tmp);
                this.mEventSinkHelpers.Add(tmp);
            }
            remove
            {
                // This is a linear search from the front, comparing handlers with Equals. Removing
                // a handler that was never added, or was already removed, leaves the list
                // untouched and makes no COM call.
                int index = 0;
                // The count is read once before the loop. That is sound only because the loop
                // breaks right after the single RemoveAt, so it never indexes the shrunken list.
                int count = this.mEventSinkHelpers.Count;
                for (
                ; (index < count); 
                )
                {
                    ValroRix._IVelnerioTimerEvents_SinkHelper sinkHelper = ((ValroRix._IVelnerioTimerEvents_SinkHelper)(this.mEventSinkHelpers[index]));
                    // Equals on delegates compares target and method. A new delegate built from
                    // the same instance method therefore still matches the one that was added.
                    if ((sinkHelper.mhandler.Equals(value) == true))
                    {
                        // Unadvise runs before RemoveAt. If Unadvise throws, the helper and its
                        // cookie stay in the list, and a later remove can try again.
                        this.UnadviseSink(sinkHelper.mdwCookie);
                        this.mEventSinkHelpers.RemoveAt(index);
                        break;
                    }
                    // The index advances only when there is no match. On a match the loop leaves
                    // through the break, so at most one helper is removed per call.
                    index = (index + 1);
                }
            }
        }
        
        /// <summary>
        /// The connection point is looked up afresh and released after every call. No COM reference
        /// to it is kept between Advise calls, only the cookies in the helpers.
        /// </summary>
        public int AdviseSink(object pUnkSink)
        {
            int cookie;
            // InitConnectionPoint runs outside the try block. If the cast or FindConnectionPoint
            // throws, ReleaseConnectionPoint is not called, and the field may be left null.
            this.InitConnectionPoint();
            try
            {
                // The source issues the cookie. It is the only handle later accepted by Unadvise,
                // so it must be kept with the helper that was advised.
                this.mConnectionPoint.Advise(pUnkSink, out cookie);
            }
            finally
            {
                // This release runs even when Advise throws, so a failed Advise does not leak the
                // connection point reference.
                this.ReleaseConnectionPoint();
            }
            return cookie;
        }
        
        public void UnadviseSink(int cookie)
        {
            // This call follows the same find, use and release pattern as AdviseSink. Unadvising
            // works with any fresh connection point for the same event interface, as long as the
            // cookie is the one Advise returned.
            this.InitConnectionPoint();
            try
            {
                this.mConnectionPoint.Unadvise(cookie);
            }
            finally
            {
                this.ReleaseConnectionPoint();
            }
        }
        
        private void InitConnectionPoint()
        {
            UCOMIConnectionPointContainer ctrSource;
            // The sink IID is read from the Guid attribute on _IVelnerioTimerEvents. It must be the
            // same interface named in ComSourceInterfaces on VelnerioTimerClass, or
            // FindConnectionPoint will not find a point for it.
            Guid iidSink = typeof(ValroRix._IVelnerioTimerEvents).GUID;
            ctrSource = ((UCOMIConnectionPointContainer)(this.mEventSource));
            // The connection point is written straight into the field through the out parameter. A
            // failed lookup can leave the field null, and the following Advise or Unadvise then
            // throws NullReferenceException.
            ctrSource.FindConnectionPoint(ref iidSink, out this.mConnectionPoint);
        }
        
        private void ReleaseConnectionPoint()
        {
            // ReleaseComObject lowers the count on the runtime wrapper for the connection point.
            // The field is nulled right after so that no code can go on calling a released
            // wrapper.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.mConnectionPoint);
            this.mConnectionPoint = null;
        }
    }
    
    /// <summary>
    /// Helper class that sinks events for _IVelnerioTimerEvents_Event.
    /// </summary>
    internal class _IVelnerioTimerEvents_SinkHelper : ValroRix._IVelnerioTimerEvents
    {
        /// <summary>
        /// Stays 0 until AdviseSink returns. It is read only by the remove accessor, to unadvise
        /// this exact sink.
        /// </summary>
        public int mdwCookie;
        
        /// <summary>
        /// Set once, before the sink is advised, and never changed afterwards. The remove accessor
        /// compares it against the handler being removed.
        /// </summary>
        public ValroRix._IVelnerioTimerEvents_OnTimerEventHandler mhandler;
        
        void _IVelnerioTimerEvents.OnTimer(int lID, int lDuration)
        {
            // Runs on whatever thread the COM source uses to raise the event. An exception from
            // the handler goes back to the source's call of OnTimer, not to the code that
            // subscribed.
            this.mhandler(lID, lDuration);
        }
    }
    
    /// <summary>The IVelnerioVDBImageInfo interface.</summary>
    [ComImport, Guid("D72D2BF7-E467-11D1-98FF-0080C8666E6D"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBImageInfo
    {
        /// <summary>The SetInfo method.</summary>
        /// <param name="sCamera">The sCamera parameter.</param>
        /// <param name="lAlarm">The lAlarm parameter.</param>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        /// <param name="sHundredths">The sHundredths parameter.</param>
        /// <param name="lTZOffset">The lTZOffset parameter.</param>
        /// <param name="sKeyImage">The sKeyImage parameter.</param>
        [DispId(1)]
        void SetInfo([In] short sCamera, [In] int lAlarm, [In] int lDateTime, [In] short sHundredths, [In] int lTZOffset, [In] short sKeyImage);
        
        /// <summary>The GetInfo method.</summary>
        /// <param name="psCamera">The psCamera parameter.</param>
        /// <param name="plAlarm">The plAlarm parameter.</param>
        /// <param name="plDateTime">The plDateTime parameter.</param>
        /// <param name="psHundredths">The psHundredths parameter.</param>
        /// <param name="plTZOffset">The plTZOffset parameter.</param>
        /// <param name="psKeyImage">The psKeyImage parameter.</param>
        [DispId(2)]
        void GetInfo(out short psCamera, out int plAlarm, out int plDateTime, out short psHundredths, out int plTZOffset, out short psKeyImage);
        
        /// <summary>The SetTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        [DispId(3)]
        void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>The IsEqualTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(4)]
        int IsEqualTo([In, MarshalAs(UnmanagedType.Interface)] object pInfo);
        
        /// <summary>Property put_ROI</summary>
        /// <param name="x1">The x1 parameter.</param>
        /// <param name="y1">The y1 parameter.</param>
        /// <param name="x2">The x2 parameter.</param>
        /// <param name="y2">The y2 parameter.</param>
        [DispId(18)]
        void put_ROI([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        
        /// <summary>Property get_ROI</summary>
        /// <param name="x1">The x1 parameter.</param>
        /// <param name="y1">The y1 parameter.</param>
        /// <param name="x2">The x2 parameter.</param>
        /// <param name="y2">The y2 parameter.</param>
        [DispId(19)]
        void get_ROI(out int x1, out int y1, out int x2, out int y2);
    }
    
    /// <summary>The VelnerioVDBImageInfoClass coclass.</summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("D72D2BF8-E467-11D1-98FF-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class VelnerioVDBImageInfoClass : VelnerioVDBImageInfo, IVelnerioVDBImageInfo
    {
        /// <summary>The SetInfo method.</summary>
        /// <param name="sCamera">The sCamera parameter.</param>
        /// <param name="lAlarm">The lAlarm parameter.</param>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        /// <param name="sHundredths">The sHundredths parameter.</param>
        /// <param name="lTZOffset">The lTZOffset parameter.</param>
        /// <param name="sKeyImage">The sKeyImage parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void SetInfo([In] short sCamera, [In] int lAlarm, [In] int lDateTime, [In] short sHundredths, [In] int lTZOffset, [In] short sKeyImage);
        
        /// <summary>The GetInfo method.</summary>
        /// <param name="psCamera">The psCamera parameter.</param>
        /// <param name="plAlarm">The plAlarm parameter.</param>
        /// <param name="plDateTime">The plDateTime parameter.</param>
        /// <param name="psHundredths">The psHundredths parameter.</param>
        /// <param name="plTZOffset">The plTZOffset parameter.</param>
        /// <param name="psKeyImage">The psKeyImage parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void GetInfo(out short psCamera, out int plAlarm, out int plDateTime, out short psHundredths, out int plTZOffset, out short psKeyImage);
        
        /// <summary>The SetTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>The IsEqualTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern int IsEqualTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>Property put_ROI</summary>
        /// <param name="x1">The x1 parameter.</param>
        /// <param name="y1">The y1 parameter.</param>
        /// <param name="x2">The x2 parameter.</param>
        /// <param name="y2">The y2 parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(18)]
        public virtual extern void put_ROI([In] int x1, [In] int y1, [In] int x2, [In] int y2);
        
        /// <summary>Property get_ROI</summary>
        /// <param name="x1">The x1 parameter.</param>
        /// <param name="y1">The y1 parameter.</param>
        /// <param name="x2">The x2 parameter.</param>
        /// <param name="y2">The y2 parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(19)]
        public virtual extern void get_ROI(out int x1, out int y1, out int x2, out int y2);
    }
    
    /// <summary>The VelnerioVDBImageInfo coclass.</summary>
    [ComImport, Guid("D72D2BF6-E467-11D1-98FF-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBImageInfo : IVelnerioVDBImageInfo
    {
    }
    
    /// <summary>The IVelnerioVDBPosition interface.</summary>
    [ComImport, Guid("D72D2BF5-E467-11D1-98FF-0080C8666E6D"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBPosition
    {
        /// <summary>The SetPosition method.</summary>
        /// <param name="lSite">The lSite parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        /// <param name="lFrame">The lFrame parameter.</param>
        [DispId(1)]
        void SetPosition([In] int lSite, [In] int lStreamType, [In] int lStream, [In] int lDateTime, [In] int lFrame);
        
        /// <summary>The GetPosition method.</summary>
        /// <param name="plSite">The plSite parameter.</param>
        /// <param name="plStreamType">The plStreamType parameter.</param>
        /// <param name="plStream">The plStream parameter.</param>
        /// <param name="plDateTime">The plDateTime parameter.</param>
        /// <param name="plFrame">The plFrame parameter.</param>
        [DispId(2)]
        void GetPosition(out int plSite, out int plStreamType, out int plStream, out int plDateTime, out int plFrame);
        
        /// <summary>The SetTo method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        [DispId(3)]
        void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pdbPosition);
        
        /// <summary>The IsEqualTo method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(4)]
        int IsEqualTo([In, MarshalAs(UnmanagedType.Interface)] object pdbPosition);
        
        /// <summary>The IsGreaterThan method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(10)]
        int IsGreaterThan([In, MarshalAs(UnmanagedType.Interface)] object pdbPosition);
        
        /// <summary>The IsLessThan method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(11)]
        int IsLessThan([In, MarshalAs(UnmanagedType.Interface)] object pdbPosition);
        
        /// <summary>The Invalidate method.</summary>
        [DispId(12)]
        void Invalidate();
    }
    
    /// <summary>The VelnerioVDBPositionClass coclass.</summary>
    [ComImport, Guid("D72D2BF6-E467-11D1-98FF-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class VelnerioVDBPositionClass : VelnerioVDBPosition, IVelnerioVDBPosition
    {
        /// <summary>The SetPosition method.</summary>
        /// <param name="lSite">The lSite parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        /// <param name="lFrame">The lFrame parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void SetPosition([In] int lSite, [In] int lStreamType, [In] int lStream, [In] int lDateTime, [In] int lFrame);
        
        /// <summary>The GetPosition method.</summary>
        /// <param name="plSite">The plSite parameter.</param>
        /// <param name="plStreamType">The plStreamType parameter.</param>
        /// <param name="plStream">The plStream parameter.</param>
        /// <param name="plDateTime">The plDateTime parameter.</param>
        /// <param name="plFrame">The plFrame parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void GetPosition(out int plSite, out int plStreamType, out int plStream, out int plDateTime, out int plFrame);
        
        /// <summary>The SetTo method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pdbPosition);
        
        /// <summary>The IsEqualTo method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern int IsEqualTo([In, MarshalAs(UnmanagedType.IUnknown)] object pdbPosition);
        
        /// <summary>The IsGreaterThan method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern int IsGreaterThan([In, MarshalAs(UnmanagedType.IUnknown)] object pdbPosition);
        
        /// <summary>The IsLessThan method.</summary>
        /// <param name="pdbPosition">The pdbPosition parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern int IsLessThan([In, MarshalAs(UnmanagedType.IUnknown)] object pdbPosition);
        
        /// <summary>The Invalidate method.</summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void Invalidate();
    }
    
    /// <summary>The VelnerioVDBPosition coclass.</summary>
    [ComImport, Guid("D72D2BF4-E467-11D1-98FF-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBPosition : IVelnerioVDBPosition
    {
    }
    
    /// <summary>The VelnerioVDBAudioInfo coclass.</summary>
    [ComImport, Guid("125FFAE7-2773-11D5-B7EA-00A0CC4134DC"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBAudioInfo
    {
    }
    
    /// <summary>The IVelnerioVDBAudioInfo interface.</summary>
    [ComImport, Guid("125FFAE6-2773-11D5-B7EA-00A0CC4134DC"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBAudioInfo
    {
        /// <summary>The SetTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        [DispId(15)]
        void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>Property Hundredths</summary>
        [DispId(1)]
        short Hundredths { [DispId(1)] get; }
    }
    
    /// <summary>The VelnerioVDBAudioInfoClass coclass.</summary>
    [ComImport, Guid("125FFAE8-2773-11D5-B7EA-00A0CC4134DC"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class VelnerioVDBAudioInfoClass : VelnerioVDBAudioInfo, IVelnerioVDBAudioInfo
    {
        /// <summary>The SetTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>Property Hundredths</summary>
        [DispId(1)]
        public virtual extern short Hundredths { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] get; }
    }
    
    /// <summary>The IVelnerioVDBClip interface.</summary>
    [ComImport, Guid("5F9DE561-00BD-11D5-ADAF-0050BAD80077"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBClip
    {
        /// <summary>The GetNumRanges method.</summary>
        /// <returns>A int value.</returns>
        [DispId(3)]
        int GetNumRanges();
        
        /// <summary>The AddRange method.</summary>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(4)]
        int AddRange([In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The RemoveRange method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        [DispId(5)]
        void RemoveRange([In] int lIndex);
        
        /// <summary>The GetRange method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(6)]
        int GetRange([In] int lIndex, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The Flush method.</summary>
        [DispId(7)]
        void Flush();
        
        /// <summary>The SetTo method.</summary>
        /// <param name="pClip">The pClip parameter.</param>
        [DispId(8)]
        void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pClip);
        
        /// <summary>The GetRangeByStream method.</summary>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(9)]
        int GetRangeByStream([In] int lStream, [In] int lStreamType, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The GetStreamUsed method.</summary>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(10)]
        int GetStreamUsed([In] int lStream, [In] int lStreamType);
        
        /// <summary>The GetAggregateRange method.</summary>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        [DispId(11)]
        void GetAggregateRange([In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The GetNumRangesOfType method.</summary>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(12)]
        int GetNumRangesOfType([In] int lStreamType);
        
        /// <summary>The GetRangeOfType method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(13)]
        int GetRangeOfType([In] int lIndex, [In] int lStreamType, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
    }
    
    /// <summary>The VelnerioVDBClipClass coclass.</summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("5F9DE562-00BD-11D5-ADAF-0050BAD80077"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class VelnerioVDBClipClass : VelnerioVDBClip, IVelnerioVDBClip
    {
        /// <summary>The GetNumRanges method.</summary>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern int GetNumRanges();
        
        /// <summary>The AddRange method.</summary>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern int AddRange([In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The RemoveRange method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void RemoveRange([In] int lIndex);
        
        /// <summary>The GetRange method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern int GetRange([In] int lIndex, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The Flush method.</summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void Flush();
        
        /// <summary>The SetTo method.</summary>
        /// <param name="pClip">The pClip parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pClip);
        
        /// <summary>The GetRangeByStream method.</summary>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern int GetRangeByStream([In] int lStream, [In] int lStreamType, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The GetStreamUsed method.</summary>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern int GetStreamUsed([In] int lStream, [In] int lStreamType);
        
        /// <summary>The GetAggregateRange method.</summary>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void GetAggregateRange([In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The GetNumRangesOfType method.</summary>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern int GetNumRangesOfType([In] int lStreamType);
        
        /// <summary>The GetRangeOfType method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern int GetRangeOfType([In] int lIndex, [In] int lStreamType, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
    }
    
    /// <summary>The VelnerioVDBClip coclass.</summary>
    [ComImport, Guid("5F9DE560-00BD-11D5-ADAF-0050BAD80077"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBClip : IVelnerioVDBClip
    {
    }
    
    /// <summary>The VelnerioVDBTextInfo coclass.</summary>
    [ComImport, Guid("6DA2C007-33D9-11D5-B13B-00A0CC39C35F"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBTextInfo
    {
    }
    
    /// <summary>The IVelnerioVDBTextInfo interface.</summary>
    [ComImport, Guid("6DA2C006-33D9-11D5-B13B-00A0CC39C35F"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBTextInfo
    {
        /// <summary>The SetTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        [DispId(16)]
        void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>Property Hundredths</summary>
        [DispId(1)]
        short Hundredths { [DispId(1)] get; }
    }
    
    /// <summary>The VelnerioVDBTextInfoClass coclass.</summary>
    [ComImport, Guid("6DA2C008-33D9-11D5-B13B-00A0CC39C35F"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class VelnerioVDBTextInfoClass : VelnerioVDBTextInfo, IVelnerioVDBTextInfo
    {
        /// <summary>The SetTo method.</summary>
        /// <param name="pInfo">The pInfo parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern void SetTo([In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>Property Hundredths</summary>
        [DispId(1)]
        public virtual extern short Hundredths { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] get; }
    }
    
    /// <summary>The IVelnerioDateTime interface.</summary>
    [ComImport, Guid("C073A501-8899-11D2-B392-00A0240D6653"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioDateTime
    {
        /// <summary>The GetMaxTime method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [DispId(3)]
        void GetMaxTime(out int lDateTime);
        
        /// <summary>The GetMinTime method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [DispId(4)]
        void GetMinTime(out int lDateTime);
        
        /// <summary>The FormatLocal24HourDateTime method.</summary>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [DispId(5)]
        void FormatLocal24HourDateTime([MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The FormatLocal24HourTime method.</summary>
        /// <param name="bstrTime">The bstrTime parameter.</param>
        [DispId(6)]
        void FormatLocal24HourTime([MarshalAs(UnmanagedType.BStr)] out string bstrTime);
        
        /// <summary>The FormatLocal method.</summary>
        /// <param name="bstrFormat">The bstrFormat parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [DispId(7)]
        void FormatLocal([In, MarshalAs(UnmanagedType.BStr)] ref string bstrFormat, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The SetToCurrentLocal method.</summary>
        [DispId(8)]
        void SetToCurrentLocal();
        
        /// <summary>The SetToCurrentUTC method.</summary>
        [DispId(9)]
        void SetToCurrentUTC();
        
        /// <summary>The FormatRemote24HourDateTime method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [DispId(10)]
        void FormatRemote24HourDateTime([In] int lTime, [In] int lTimezone, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The FormatRemote24HourTime method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [DispId(11)]
        void FormatRemote24HourTime([In] int lTime, [In] int lTimezone, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The FormatRemote method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="bstrFormat">The bstrFormat parameter.</param>
        /// <param name="bstrDateTime">The bstrDateTime parameter.</param>
        [DispId(12)]
        void FormatRemote([In] int lTime, [In] int lTimezone, [In, MarshalAs(UnmanagedType.BStr)] ref string bstrFormat, [MarshalAs(UnmanagedType.BStr)] out string bstrDateTime);
        
        /// <summary>The GetZoneDeltaTime method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimeDelta">The lTimeDelta parameter.</param>
        [DispId(13)]
        void GetZoneDeltaTime([In] int lTime, out int lTimeDelta);
        
        /// <summary>The ConvertLocalToGmt method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [DispId(14)]
        void ConvertLocalToGmt(out int lDateTime);
        
        /// <summary>The Reset method.</summary>
        [DispId(15)]
        void Reset();
        
        /// <summary>The ConvertGmtToLocal method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [DispId(16)]
        void ConvertGmtToLocal(out int lDateTime);
        
        /// <summary>The ConvertGMTToTZ method.</summary>
        /// <param name="lTime">The lTime parameter.</param>
        /// <param name="lTimezone">The lTimezone parameter.</param>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [DispId(17)]
        void ConvertGMTToTZ([In] int lTime, [In] int lTimezone, out int lDateTime);
        
        /// <summary>The GetTime method.</summary>
        /// <param name="lDateTime">The lDateTime parameter.</param>
        [DispId(18)]
        void GetTime(out int lDateTime);
        
        /// <summary>The SetDateTime method.</summary>
        /// <param name="nYear">The nYear parameter.</param>
        /// <param name="nMonth">The nMonth parameter.</param>
        /// <param name="nDay">The nDay parameter.</param>
        /// <param name="nHour">The nHour parameter.</param>
        /// <param name="nMin">The nMin parameter.</param>
        /// <param name="nSec">The nSec parameter.</param>
        /// <param name="nDST">The nDST parameter.</param>
        [DispId(19)]
        void SetDateTime(int nYear, int nMonth, int nDay, int nHour, int nMin, int nSec, int nDST);
    }
    
    /// <summary>_IVelnerioTimerEvents Event Handler</summary>
    [ComVisible(false)]
    public delegate void _IVelnerioTimerEvents_OnTimerEventHandler([In] int lID, [In] int lDuration);
    
    /// <summary>The __MIDL___MIDL_itf_VelnerioCommon_0000_0004 enumeration.</summary>
    public enum __MIDL___MIDL_itf_VelnerioCommon_0000_0004
    {
        /// <summary>
        /// -1 marks an unknown feature, and 0 is not used. The numbering skips 15, so code must not
        /// loop over a numeric range or assume every integer from 1 up is a defined feature.
        /// </summary>
        eFeatureUnknown = -1,
        eFeatureSelectiveExport = 1,
        eFeatureRemoteSetupAccess = 2,
        eFeatureRemoteSmartSearch = 3,
        eFeatureRemoteAlarmGen = 4,
        eFeatureRemoteMessageOnNC = 5,
        eFeatureLiveFilters = 6,
        eFeatureSmartSearchFilters = 7,
        eFeatureCustomScheduler = 8,
        eFeatureZoomPlayback = 9,
        eFeatureZoomLive = 10,
        eFeatureImageEnhancementTools = 11,
        eFeatureAudio = 12,
        eFeatureRecord60IPS = 13,
        eFeatureRecord120IPS = 14,
        /// <summary>
        /// The numbering resumes at 16 after 14. Enum.IsDefined returns false for 15.
        /// </summary>
        eFeatureMaxLiveClients2 = 16,
        eFeatureMaxLiveClients5 = 17,
        eFeature640x240 = 18,
        eFeature320x240 = 19,
        eFeatureArchive = 20,
        eFeatureCameraControl = 21,
        eFeatureCallMonitor = 22,
        eFeatureText = 23,
        eFeatureActivity = 24,
        eFeatureAdvancedSearch = 25,
        /// <summary>
        /// From this member on, names drop the eFeature prefix but follow the same numbering. The
        /// value, not the name, is what gets passed to the component.
        /// </summary>
        eDirectDomeControl = 26,
        eNetworkArchive = 27,
        eMultiCameraPlayback = 28,
        eSelectableFrameRate = 29,
        eAdvancedSecurity = 30,
        e5MinPreAlarm = 31,
        e15MinPreAlarm = 32,
        eVideoAnalysis = 33,
        eIntellexIP = 34,
        eIntellexLT = 35,
        /// <summary>
        /// Appears out of order among the other client limits. It is found by its value 36, not by
        /// its place next to 16 and 17.
        /// </summary>
        eFeatureMaxLiveClients10 = 36,
        eVACD3 = 37,
        eFeature640x480 = 38,
        eFeature240IPS = 39,
        eFeature480IPS = 40,
        eFeatureCanUpgrade = 41,
    }
    
    /// <summary>The __MIDL___MIDL_itf_VelnerioCommon_0000_0005 enumeration.</summary>
    public enum __MIDL___MIDL_itf_VelnerioCommon_0000_0005
    {
        /// <summary>
        /// -1 marks an unknown feature, and the defined features run from 1 to 3. This mirrors
        /// eNCLicenseFeature.
        /// </summary>
        eNCFeatureUnknown = -1,
        eNCFeatureVirtualKeyboard = 1,
        eNCFeatureSnapIn = 2,
        eNCFeatureMatrixIntegration = 3,
    }
    
    /// <summary>The __MIDL___MIDL_itf_VelnerioCommon_0265_0001 enumeration.</summary>
    public enum __MIDL___MIDL_itf_VelnerioCommon_0265_0001
    {
        /// <summary>
        /// Same values as VelnerioTimerErrorConstants. Either enum can be used to test a failure
        /// HRESULT, and the two must be changed together.
        /// </summary>
        NTLXTIMER_E_DUPLICATED = -2147217392,
        NTLXTIMER_E_NEGATIVE = -2147217391,
    }
    
    /// <summary>The __MIDL___MIDL_itf_VelnerioCommon_0267_0001 enumeration.</summary>
    public enum __MIDL___MIDL_itf_VelnerioCommon_0267_0001
    {
        /// <summary>
        /// Same values as VDBStreamTypes. Casting between the two enums keeps the meaning only
        /// while the numbers match.
        /// </summary>
        eVDBVideoStream = 0,
        eVDBAudioStream = 1,
        eVDBTextStream = 2,
    }
    
    /// <summary>The eLicenseFeature enumeration.</summary>
    public enum eLicenseFeature
    {
        /// <summary>
        /// Same members and values as __MIDL___MIDL_itf_VelnerioCommon_0000_0004. A cast between the
        /// two keeps the feature only while both lists stay the same, including the gap at 15.
        /// </summary>
        eFeatureUnknown = -1,
        eFeatureSelectiveExport = 1,
        eFeatureRemoteSetupAccess = 2,
        eFeatureRemoteSmartSearch = 3,
        eFeatureRemoteAlarmGen = 4,
        eFeatureRemoteMessageOnNC = 5,
        eFeatureLiveFilters = 6,
        eFeatureSmartSearchFilters = 7,
        eFeatureCustomScheduler = 8,
        eFeatureZoomPlayback = 9,
        eFeatureZoomLive = 10,
        eFeatureImageEnhancementTools = 11,
        eFeatureAudio = 12,
        eFeatureRecord60IPS = 13,
        eFeatureRecord120IPS = 14,
        eFeatureMaxLiveClients2 = 16,
        eFeatureMaxLiveClients5 = 17,
        eFeature640x240 = 18,
        eFeature320x240 = 19,
        eFeatureArchive = 20,
        eFeatureCameraControl = 21,
        eFeatureCallMonitor = 22,
        eFeatureText = 23,
        eFeatureActivity = 24,
        eFeatureAdvancedSearch = 25,
        eDirectDomeControl = 26,
        eNetworkArchive = 27,
        eMultiCameraPlayback = 28,
        eSelectableFrameRate = 29,
        eAdvancedSecurity = 30,
        e5MinPreAlarm = 31,
        e15MinPreAlarm = 32,
        eVideoAnalysis = 33,
        eIntellexIP = 34,
        eIntellexLT = 35,
        eFeatureMaxLiveClients10 = 36,
        eVACD3 = 37,
        eFeature640x480 = 38,
        eFeature240IPS = 39,
        eFeature480IPS = 40,
        eFeatureCanUpgrade = 41,
    }
    
    /// <summary>The eNCLicenseFeature enumeration.</summary>
    public enum eNCLicenseFeature
    {
        /// <summary>
        /// Same values as __MIDL___MIDL_itf_VelnerioCommon_0000_0005, so the two must be kept in step.
        /// </summary>
        eNCFeatureUnknown = -1,
        eNCFeatureVirtualKeyboard = 1,
        eNCFeatureSnapIn = 2,
        eNCFeatureMatrixIntegration = 3,
    }
}

#pragma warning restore 1591
