/*
 * Wraps a COM voice and text calling object for .NET and relays its callbacks into managed
 * delegates. SelvorixExtendedClass has no managed bodies: each extern member is supplied by the
 * runtime and forwarded to the COM object by its DispId. Events flow the other way. The COM source
 * calls a method on _DSelvorixExtendedEvents_SinkHelper, which invokes whatever delegate is stored
 * in the matching public field. The delegate types on the class's events match the sink's fields,
 * so a handler has the same signature on both sides. The directive suppresses the
 * missing-XML-comment warning (CS1591) up to the restore at the end.
 */
#pragma warning disable 1591

namespace FenneTix {
    using System;
    
    
    /// <summary>
    /// Wrapper object for control FenneTix._DSelvorixExtendedEvents; this interface should
    ///             be supported if you want to receive events from Selvorix voice API object.
    ///           
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _DSelvorixExtendedEvents_SinkHelper : _DSelvorixExtendedEvents {
        
        /// <summary>
        /// EventHandler delegate for _DSelvorixExtendedEvents.OnWhisperTextEvent
        /// </summary>
        public _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler m_OnWhisperTextEventDelegate;
        
        /// <summary>
        /// EventHandler delegate for _DSelvorixExtendedEvents.OnAddConferenceEvent
        /// </summary>
        public _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler m_OnAddConferenceEventDelegate;
        
        /// <summary>
        /// EventHandler delegate for _DSelvorixExtendedEvents.OnConnectionEvent
        /// </summary>
        public _DSelvorixExtendedEvents_OnConnectionEventEventHandler m_OnConnectionEventDelegate;
        
        /// <summary>
        /// EventHandler delegate for _DSelvorixExtendedEvents.OnTextEvent
        /// </summary>
        public _DSelvorixExtendedEvents_OnTextEventEventHandler m_OnTextEventDelegate;
        
        /// <summary>
        /// EventHandler delegate for _DSelvorixExtendedEvents.OnStatusEvent
        /// </summary>
        public _DSelvorixExtendedEvents_OnStatusEventEventHandler m_OnStatusEventDelegate;
        
        /// <summary>
        /// Connection point cookie
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Event proxy method
        /// </summary>
        public void OnWhisperTextEvent(string TextMsg, string FromIP, int FromPort, string UserData) {
            // Every proxy method follows this shape. With no delegate assigned, the incoming call
            // returns without doing anything, so an event nobody subscribed to is dropped.
            if ((this.m_OnWhisperTextEventDelegate != null)) {
                // Arguments pass through unchanged and in the same order. For a multicast delegate
                // the handlers run in order; if one throws, later ones are skipped and the
                // exception leaves this method back toward the caller.
                this.m_OnWhisperTextEventDelegate(TextMsg, FromIP, FromPort, UserData);
            }
        }
        
        /// <summary>
        /// Event proxy method
        /// </summary>
        public void OnAddConferenceEvent(string IP, int Port, string UserData) {
            // Same null check as the other proxies; without a handler, a conference-add
            // notification is discarded here.
            if ((this.m_OnAddConferenceEventDelegate != null)) {
                // IP and Port here identify the same kind of remote party that AcceptAddInConf and
                // CancelAddInConf take, so a handler can pass them straight back to either call.
                this.m_OnAddConferenceEventDelegate(IP, Port, UserData);
            }
        }
        
        /// <summary>
        /// Event proxy method
        /// </summary>
        public void OnConnectionEvent(string IP, int Port, string UserData) {
            // Connection notifications are dropped when no handler is set, the same as the other
            // proxies.
            if ((this.m_OnConnectionEventDelegate != null)) {
                // The IP and Port delivered here have the same shape as the arguments of
                // AcceptIncomingCall and CancelIncomingCall, which is how a handler answers a
                // specific caller.
                this.m_OnConnectionEventDelegate(IP, Port, UserData);
            }
        }
        
        /// <summary>
        /// Event proxy method
        /// </summary>
        public void OnTextEvent(string TextMsg, string IP, int Port, string UserData) {
            // Plain text messages are forwarded only when a handler is present.
            if ((this.m_OnTextEventDelegate != null)) {
                // Unlike OnWhisperTextEvent, the address pair arrives as IP and Port rather than
                // FromIP and FromPort, but the order is still message, address, port, user data.
                this.m_OnTextEventDelegate(TextMsg, IP, Port, UserData);
            }
        }
        
        /// <summary>
        /// Event proxy method
        /// </summary>
        public void OnStatusEvent(int StatusCode, string UserData, int TimeOut) {
            // Status notifications are skipped when no handler is set.
            if ((this.m_OnStatusEventDelegate != null)) {
                // StatusCode and TimeOut are plain ints passed through untouched; nothing in this
                // class interprets them.
                this.m_OnStatusEventDelegate(StatusCode, UserData, TimeOut);
            }
        }
        
        /// <summary>
        /// Class Constructor
        /// </summary>
        internal _DSelvorixExtendedEvents_SinkHelper() {
            // These assignments equal the default field values. Nothing else in this class reads
            // or writes m_dwCookie. The constructor is internal, so only code in this assembly can
            // create a sink, though its fields are public.
            this.m_dwCookie = 0;
            // With every delegate cleared, each proxy method is a no-op until a delegate is
            // assigned after construction.
            this.m_OnWhisperTextEventDelegate = null;
            this.m_OnAddConferenceEventDelegate = null;
            this.m_OnConnectionEventDelegate = null;
            this.m_OnTextEventDelegate = null;
            this.m_OnStatusEventDelegate = null;
        }
    }
    
    /// <summary>
    /// This interface has all the methods to start/accept/reject/end voice/text communications 
    ///             between two parties. Also methods to increase/decrease input/output voice 
    ///             volume and access to the errors occurred will be provided.
    /// 
    ///             This object also has 5 events:
    ///             1- Connection event : To get events when a connection
    ///                      started/accepted/rejected/ended
    /// 
    ///             2- Text event : To get events about a text message received from a remote machine
    /// 
    ///             3- WhisperText event: To get events about a whisper text message received from 
    ///                      a remote machine(private chat)
    /// 
    ///             4- AddConnection event: To get events about adding a new party to the conference
    /// 
    ///             5- Status event: To get events about the other person status
    ///             (Busy/Not available/Accept timed out/Reject timed out)
    ///           
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(34)))]
    [System.Runtime.InteropServices.GuidAttribute("E4393A70-6C8E-4353-85AB-8F34D4183E69")]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("FenneTix._DSelvorixExtendedEvents\0\0")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class SelvorixExtendedClass : _DSelvorixExtended, SelvorixExtended, _DSelvorixExtendedEvents_Event {
        
        /// <summary>
        /// Launch SDK with the specify listen port. 
        /// </summary>
        /// <remarks>
        /// Call this method once to let the SDK know the local port to listen to.
        /// </remarks>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern bool Initialize(int ListenPort, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string CryptographyKey);
        /// <summary>
        /// Returns void, so unlike Initialize its outcome cannot be checked from a return value.
        /// Its DispId of 2 follows Initialize's 1.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual extern void UnInitialize();
        /// <summary>
        /// Takes no key. The only member here that accepts a key is Initialize, through its
        /// CryptographyKey argument, so this switch works on whatever key was given there.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern bool EnableCryptography();
        /// <summary>
        /// Counterpart of EnableCryptography with the same empty signature and a bool result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern bool DisableCryptography();
        /// <summary>
        /// Starts voice/text communications with the callee. If the method returns true, it means the call is successful. 
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern bool Connect([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ToIP, int ToPort, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData, int TimeOut);
        /// <summary>
        /// Takes no IP or port, unlike CancelIncomingCall and CancelAddInConf, so the caller cannot
        /// pick which party it applies to.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern bool Disconnect();
        /// <summary>
        /// No range check happens on the managed side; the int reaches the COM object as given.
        /// GetSpkVolume reads the value back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern bool SetSpkVolume(int Volume);
        /// <summary>
        /// The returned int comes straight from the COM object, with no scaling or clamping applied
        /// here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern int GetSpkVolume();
        /// <summary>
        /// Same shape as SetSpkVolume, for the input side. No bounds are enforced before the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern bool SetMicVolume(int Volume);
        /// <summary>
        /// Read counterpart of SetMicVolume, returned unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern int GetMicVolume();
        /// <summary>
        /// Starts the recording group of DispIds 11 to 14. None of these takes a buffer, so
        /// recorded data leaves the object only through SaveRecordingToWaveFile.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual extern bool StartRecording();
        /// <summary>
        /// Takes no arguments and returns only success or failure; the recorded data stays inside
        /// the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern bool StopRecording();
        /// <summary>
        /// Takes no arguments; like the rest of the recording group, it reports only a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern bool ResetRecording();
        /// <summary>
        /// FileName is marshalled as a BSTR and passed on as is. No path validation or file
        /// handling happens in managed code.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern bool SaveRecordingToWaveFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);
        /// <summary>
        /// IP and Port select the caller, matching the values OnConnectionEvent delivers. TimeOut
        /// is an int with no unit or range enforced here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern bool AcceptIncomingCall([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string IP, int Port, int TimeOut);
        /// <summary>
        /// Same IP and Port pair as AcceptIncomingCall, without a TimeOut.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual extern bool CancelIncomingCall([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string IP, int Port);
        /// <summary>
        /// Takes no IP or port, unlike SendWhisperTextMsg, so the destination is not chosen by the
        /// caller. UserData travels alongside the text as a separate BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual extern bool SendTextMsg([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string TextMsg, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData);
        /// <summary>
        /// ToIP and ToPort name the recipient. On the receiving side they appear as FromIP and
        /// FromPort in OnWhisperTextEvent, in the same argument order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual extern bool SendWhisperTextMsg([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string TextMsg, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ToIP, int ToPort, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData);
        /// <summary>
        /// The other members return only true or false, or a volume, byte count or rate. This int
        /// is the only other value handed back, and it needs no arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual extern int GetObjectError();
        /// <summary>
        /// The key string is marshalled as a BSTR and passed through; the bool result is the only
        /// feedback.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual extern bool SetLicenceKey([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string LicenceKey);
        /// <summary>
        /// The busy and not-available toggles return void, so their effect is not reported by the
        /// call itself.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual extern void DisableBusyState();
        /// <summary>
        /// Paired with DisableBusyState at DispIds 22 and 21. Neither takes arguments or returns a
        /// value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual extern void EnableBusyState();
        /// <summary>
        /// Same void, argument-free shape as the busy-state pair.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern void DisableNotAvailableState();
        /// <summary>
        /// Enabling counterpart at DispId 24; no return value to check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public virtual extern void EnableNotAvailableState();
        /// <summary>
        /// The mic boost members return bool. Here it is a call result, whereas IsMicBoostEnable's
        /// bool reports a state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        public virtual extern bool EnableMicBoost();
        /// <summary>
        /// Counterpart of EnableMicBoost with the same empty signature.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        public virtual extern bool DisableMicBoost();
        /// <summary>
        /// The only query in the boost group. Its bool is the current setting, not a call outcome.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        public virtual extern bool IsMicBoostEnable();
        /// <summary>
        /// A single method covers both directions: the Mute argument selects muting or unmuting the
        /// input.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        public virtual extern bool MuteMic(bool Mute);
        /// <summary>
        /// Same pattern as MuteMic, for the output side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        public virtual extern bool MuteSpk(bool Mute);
        /// <summary>
        /// Returns a signed 32-bit int, so the largest count it can express is 2,147,483,647 bytes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        public virtual extern int GetOutBoundTotalBytes();
        /// <summary>
        /// Inbound counterpart of GetOutBoundTotalBytes, with the same 32-bit signed range.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        public virtual extern int GetInBoundTotalBytes();
        /// <summary>
        /// Returned as an int with no unit conversion on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        public virtual extern int GetOutBoundDataRate();
        /// <summary>
        /// Inbound counterpart of GetOutBoundDataRate, returned unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        public virtual extern int GetInBoundDataRate();
        /// <summary>
        /// Same argument shape as Connect (address, port, user data, timeout), applied to adding a
        /// party. The remote side learns of it through OnAddConferenceEvent with IP, Port and
        /// UserData.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        public virtual extern bool AddInConf([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string IP, int Port, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string UserData, int TimeOut);
        /// <summary>
        /// Answers an add request identified by the IP and Port from OnAddConferenceEvent; TimeOut
        /// is passed through unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(35)]
        public virtual extern bool AcceptAddInConf([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string IP, int Port, int TimeOut);
        /// <summary>
        /// Declines the add request identified by IP and Port, without a timeout.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(36)]
        public virtual extern bool CancelAddInConf([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string IP, int Port);
        /// <summary>
        /// Returns void, so disabling cannot report failure, while EnableVoiceActivityDetection
        /// returns bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        public virtual extern void DisableVoiceActivityDetection();
        /// <summary>
        /// Sensitivity and SilenceDuration are plain ints with no units or ranges checked here. The
        /// bool result is the only sign they were accepted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.DispIdAttribute(38)]
        public virtual extern bool EnableVoiceActivityDetection(int Sensitivity, int SilenceDuration);
        /// <summary>
        /// The runtime supplies add and remove for these extern events. The handler type matches
        /// m_OnStatusEventDelegate on the sink helper, so both accept (StatusCode, UserData,
        /// TimeOut).
        /// </summary>
        public virtual extern event _DSelvorixExtendedEvents_OnStatusEventEventHandler OnStatusEvent;
        /// <summary>
        /// Handler signature is (TextMsg, IP, Port, UserData), the same type stored in
        /// m_OnTextEventDelegate.
        /// </summary>
        public virtual extern event _DSelvorixExtendedEvents_OnTextEventEventHandler OnTextEvent;
        /// <summary>
        /// Handlers receive (IP, Port, UserData), which can be passed to AcceptIncomingCall or
        /// CancelIncomingCall.
        /// </summary>
        public virtual extern event _DSelvorixExtendedEvents_OnConnectionEventEventHandler OnConnectionEvent;
        /// <summary>
        /// Handlers receive (IP, Port, UserData), which can be passed to AcceptAddInConf or
        /// CancelAddInConf.
        /// </summary>
        public virtual extern event _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler OnAddConferenceEvent;
        /// <summary>
        /// Handlers receive the sender as FromIP and FromPort, the pair a reply through
        /// SendWhisperTextMsg would use as ToIP and ToPort.
        /// </summary>
        public virtual extern event _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler OnWhisperTextEvent;
    }
}
#pragma warning restore 1591
