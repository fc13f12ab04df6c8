/*
 * Declares the managed view of a COM component that exposes voice and text session control through
 * two dispatch-only interfaces: one of commands the program calls and one of events the component
 * raises. Every call on either interface goes through IDispatch and is matched by its DispId, so
 * each DispId must agree with the component's type library. Strings cross the boundary as COM
 * BSTRs. Each delegate has the same parameter list as one event method, so handlers for the
 * component's events can be typed against it.
 */
namespace FenneTix
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    /// <summary>
    /// Matches OnStatusEvent (DispId 1) parameter for parameter. ComVisible(false) keeps this
    /// delegate out of what the assembly exposes to COM, as it does for every delegate here.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DSelvorixExtendedEvents_OnStatusEventEventHandler(int StatusCode, [MarshalAs(UnmanagedType.BStr)] string IP, int Port);

    /// <summary>
    /// Event interface that the component calls back on. Because it is InterfaceIsIDispatch,
    /// callbacks arrive through IDispatch::Invoke and are matched by DispId rather than by method
    /// order, so renumbering a DispId would send that event to the wrong handler or to none.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3F743952-F75B-474F-B605-C497229B5C11")]
    public interface _DSelvorixExtendedEvents
    {
        /// <summary>
        /// InternalCall means the runtime supplies the body through the COM interop layer, and
        /// PreserveSig keeps the signature exactly as written instead of rewriting it around an
        /// HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void OnStatusEvent(int StatusCode, [MarshalAs(UnmanagedType.BStr)] string IP, int Port);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void OnTextEvent([MarshalAs(UnmanagedType.BStr)] string TextMsg, [MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnConnectionEvent([MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        void OnAddConferenceEvent([MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        void OnWhisperTextEvent([MarshalAs(UnmanagedType.BStr)] string TextMsg, [MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);
    }

    /// <summary>
    /// Command interface, dispatch-only like the event interface. FHidden marks it as hidden in
    /// type library browsers but does not change how calls are made.
    /// </summary>
    [ComImport, Guid("C7AF0668-30C2-4B42-B080-3B113C299A52"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DSelvorixExtended
    {
        /// <summary>
        /// Takes the listen port and a cryptography key string and reports its outcome only as a
        /// bool, so callers learn of a failure through the return value and not through an
        /// exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        bool Initialize(int ListenPort, [MarshalAs(UnmanagedType.BStr)] string CryptographyKey);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void UnInitialize();
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool EnableCryptography();
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DisableCryptography();
        /// <summary>
        /// TimeOut is passed to the component unchanged. The managed side does no checking of the
        /// address, port or timeout.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Connect([MarshalAs(UnmanagedType.BStr)] string ToIP, int ToPort, [MarshalAs(UnmanagedType.BStr)] string UserData, int TimeOut);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        bool Disconnect();
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetSpkVolume(int Volume);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        int GetSpkVolume();
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetMicVolume(int Volume);
        [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetMicVolume();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(11)]
        bool StartRecording();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        bool StopRecording();
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool ResetRecording();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(14)]
        bool SaveRecordingToWaveFile([MarshalAs(UnmanagedType.BStr)] string FileName);
        [DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool AcceptIncomingCall([MarshalAs(UnmanagedType.BStr)] string IP, int Port, int TimeOut);
        /// <summary>
        /// DispIds written in hex continue the same numbering as the decimal ones: 0x10 is 16,
        /// coming right after 15.
        /// </summary>
        [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool CancelIncomingCall([MarshalAs(UnmanagedType.BStr)] string IP, int Port);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x11)]
        bool SendTextMsg([MarshalAs(UnmanagedType.BStr)] string TextMsg, [MarshalAs(UnmanagedType.BStr)] string UserData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x12)]
        bool SendWhisperTextMsg([MarshalAs(UnmanagedType.BStr)] string TextMsg, [MarshalAs(UnmanagedType.BStr)] string ToIP, int ToPort, [MarshalAs(UnmanagedType.BStr)] string UserData);
        /// <summary>
        /// Returns the component's error state as a plain int. Nothing on the managed side turns it
        /// into an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x13)]
        int GetObjectError();
        /// <summary>
        /// DispIds mix decimal and hex without breaking the sequence: 0x13 is 19, this one is 20,
        /// and the next, 0x15, is 21.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(20)]
        bool SetLicenceKey([MarshalAs(UnmanagedType.BStr)] string LicenceKey);
        /// <summary>
        /// The busy and not-available toggles return void, so unlike most commands they report no
        /// success or failure.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x15)]
        void DisableBusyState();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x16)]
        void EnableBusyState();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x17)]
        void DisableNotAvailableState();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x18)]
        void EnableNotAvailableState();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x19)]
        bool EnableMicBoost();
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DisableMicBoost();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1b)]
        bool IsMicBoostEnable();
        [DispId(0x1c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool MuteMic(bool Mute);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1d)]
        bool MuteSpk(bool Mute);
        /// <summary>
        /// Byte counters and data rates come back as 32-bit signed ints, so they cannot hold values
        /// above 2,147,483,647.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(30)]
        int GetOutBoundTotalBytes();
        [DispId(0x1f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetInBoundTotalBytes();
        [DispId(0x20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetOutBoundDataRate();
        [DispId(0x21), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetInBoundDataRate();
        /// <summary>
        /// Conference requests take the same arguments as Connect. AcceptAddInConf and
        /// CancelAddInConf follow the same shape as the incoming-call accept and cancel pair at
        /// DispIds 15 and 16.
        /// </summary>
        [DispId(0x22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool AddInConf([MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData, int TimeOut);
        [DispId(0x23), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool AcceptAddInConf([MarshalAs(UnmanagedType.BStr)] string IP, int Port, int TimeOut);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x24)]
        bool CancelAddInConf([MarshalAs(UnmanagedType.BStr)] string IP, int Port);
        /// <summary>
        /// Disabling voice activity detection returns nothing, while enabling it takes a
        /// sensitivity and a silence duration and returns a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x25)]
        void DisableVoiceActivityDetection();
        [DispId(0x26), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool EnableVoiceActivityDetection(int Sensitivity, int SilenceDuration);
    }

    /// <summary>
    /// Matches OnAddConferenceEvent (DispId 4). Its parameters are the same as those of the
    /// connection event delegate, but as a separate type it cannot be assigned where the other is
    /// expected.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler([MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);

    [ComVisible(false)]
    public delegate void _DSelvorixExtendedEvents_OnConnectionEventEventHandler([MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);

    /// <summary>
    /// Matches OnTextEvent (DispId 2). The message text comes first, then the sender's IP and port,
    /// then UserData.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DSelvorixExtendedEvents_OnTextEventEventHandler([MarshalAs(UnmanagedType.BStr)] string TextMsg, [MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);

    /// <summary>
    /// Matches OnWhisperTextEvent (DispId 5). It has the same signature as the text event delegate,
    /// and keeping it a distinct type stops a whisper handler from being attached to ordinary text
    /// events by mistake.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler([MarshalAs(UnmanagedType.BStr)] string TextMsg, [MarshalAs(UnmanagedType.BStr)] string IP, int Port, [MarshalAs(UnmanagedType.BStr)] string UserData);
}
