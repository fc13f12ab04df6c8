/*
 * Wraps an ActiveX control in a Windows Forms AxHost so that .NET code can call its methods and
 * receive its five events. AttachInterfaces casts the hosted object to FenneTix._DSelvorixExtended
 * and stores it in ocx. Each wrapper method, from EnableVoiceActivityDetection to Initialize,
 * checks ocx and then forwards its arguments and result unchanged; while ocx is null it throws
 * InvalidActiveXStateException instead. CreateSink subscribes an
 * AxSelvorixExtendedEventMulticaster to the control's _DSelvorixExtendedEvents connection point,
 * and DetachSink ends that subscription through the stored cookie. The internal RaiseOn methods
 * invoke the handler chains built by the event accessors, passing the data classes declared at the
 * end of the file.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using FenneTix;

namespace AxFenneTix
{
    /// <summary>
    /// The ClsidAttribute value matches the string passed to the base constructor. DefaultEvent
    /// names OnStatusEvent, so renaming that event means updating this attribute as well.
    /// </summary>
    [AxHost.ClsidAttribute("{E4393A70-6C8E-4353-85AB-8F34D4183E69}")]
    [DefaultEvent("OnStatusEvent")]
    [DesignTimeVisible(true)]
    public  class AxSelvorixExtended : AxHost
    {
        /// <summary>
        /// Typed view of the hosted object, assigned only in AttachInterfaces. It stays null until
        /// then, or if the cast there throws, and every wrapper method treats null as "not ready".
        /// </summary>
        private FenneTix._DSelvorixExtended ocx;
        /// <summary>
        /// Sink built in CreateSink with this control as its constructor argument, then handed to
        /// the connection point cookie.
        /// </summary>
        private AxSelvorixExtendedEventMulticaster eventMulticaster;
        /// <summary>
        /// Result of subscribing the sink. DetachSink needs it to unsubscribe, and it stays null if
        /// no CreateSink call has got as far as storing it.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;
        /// <summary>
        /// These five backing fields each hold the delegate chain built by one event's accessors,
        /// or null when no handler is attached; the matching RaiseOn method reads the field.
        /// </summary>
        private _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler whisperTextEventHandler = null;
        private _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler addConferenceEventHandler = null;
        private _DSelvorixExtendedEvents_OnConnectionEventEventHandler connectionEventHandler = null;
        private _DSelvorixExtendedEvents_OnTextEventEventHandler textEventHandler = null;
        private _DSelvorixExtendedEvents_OnStatusEventEventHandler statusEventHandler = null;

        /// <summary>
        /// Passes the same class id as ClsidAttribute to AxHost, which uses it to create the
        /// underlying control; ocx is not set here but later, in AttachInterfaces.
        /// </summary>
        public AxSelvorixExtended() : base("E4393A70-6C8E-4353-85AB-8F34D4183E69") { }

        /// <summary>
        /// Each accessor replaces the backing field with a new combined or reduced delegate.
        /// Synchronized makes every accessor lock on this instance, so adds and removes on any of
        /// the five events run one at a time. The other four events repeat this pattern.
        /// </summary>
        public event _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler OnWhisperTextEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Combining with a null field yields value itself. Adding the same handler twice
                // puts it in the chain twice, so it then runs twice per raise.
                whisperTextEventHandler = (_DSelvorixExtendedEvents_OnWhisperTextEventEventHandler)System.Delegate.Combine(whisperTextEventHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // Remove drops the last matching occurrence. Removing a handler that is not
                // attached leaves the field as it was, and removing the only one sets the field
                // back to null.
                whisperTextEventHandler = (_DSelvorixExtendedEvents_OnWhisperTextEventEventHandler)System.Delegate.Remove(whisperTextEventHandler, value);
            }
        }

        /// <summary>
        /// Same accessor pattern, backed by addConferenceEventHandler and raised by
        /// RaiseOnOnAddConferenceEvent.
        /// </summary>
        public event _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler OnAddConferenceEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                addConferenceEventHandler = (_DSelvorixExtendedEvents_OnAddConferenceEventEventHandler)System.Delegate.Combine(addConferenceEventHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                addConferenceEventHandler = (_DSelvorixExtendedEvents_OnAddConferenceEventEventHandler)System.Delegate.Remove(addConferenceEventHandler, value);
            }
        }

        /// <summary>
        /// Same accessor pattern, backed by connectionEventHandler and raised by
        /// RaiseOnOnConnectionEvent.
        /// </summary>
        public event _DSelvorixExtendedEvents_OnConnectionEventEventHandler OnConnectionEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                connectionEventHandler = (_DSelvorixExtendedEvents_OnConnectionEventEventHandler)System.Delegate.Combine(connectionEventHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                connectionEventHandler = (_DSelvorixExtendedEvents_OnConnectionEventEventHandler)System.Delegate.Remove(connectionEventHandler, value);
            }
        }

        /// <summary>
        /// Same accessor pattern, backed by textEventHandler and raised by RaiseOnOnTextEvent.
        /// </summary>
        public event _DSelvorixExtendedEvents_OnTextEventEventHandler OnTextEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                textEventHandler = (_DSelvorixExtendedEvents_OnTextEventEventHandler)System.Delegate.Combine(textEventHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                textEventHandler = (_DSelvorixExtendedEvents_OnTextEventEventHandler)System.Delegate.Remove(textEventHandler, value);
            }
        }

        /// <summary>
        /// Same accessor pattern, backed by statusEventHandler; this is the event named by
        /// DefaultEvent on the class.
        /// </summary>
        public event _DSelvorixExtendedEvents_OnStatusEventEventHandler OnStatusEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                statusEventHandler = (_DSelvorixExtendedEvents_OnStatusEventEventHandler)System.Delegate.Combine(statusEventHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                statusEventHandler = (_DSelvorixExtendedEvents_OnStatusEventEventHandler)System.Delegate.Remove(statusEventHandler, value);
            }
        }

        /// <summary>
        /// Returns the control's result unchanged. The null check makes a call that comes before
        /// AttachInterfaces has set ocx throw InvalidActiveXStateException naming this method,
        /// rather than NullReferenceException. Every wrapper below repeats this, each with its own
        /// name in the exception.
        /// </summary>
        public virtual bool EnableVoiceActivityDetection(int sensitivity, int silenceDuration)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnableVoiceActivityDetection", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.EnableVoiceActivityDetection(sensitivity, silenceDuration);
        }

        /// <summary>
        /// Returns nothing, so unlike the bool wrappers the caller gets no result back from the
        /// control.
        /// </summary>
        public virtual void DisableVoiceActivityDetection()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DisableVoiceActivityDetection", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.DisableVoiceActivityDetection();
        }

        /// <summary>
        /// The wrapper validates no argument: iP may be null and port may be any int, and the
        /// control alone decides what it accepts.
        /// </summary>
        public virtual bool CancelAddInConf(string iP, int port)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CancelAddInConf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.CancelAddInConf(iP, port);
        }

        /// <summary>
        /// timeOut is forwarded as given; this wrapper neither applies a unit nor imposes a range.
        /// </summary>
        public virtual bool AcceptAddInConf(string iP, int port, int timeOut)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("AcceptAddInConf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.AcceptAddInConf(iP, port, timeOut);
        }

        /// <summary>
        /// userData goes to the control as is; the wrapper neither stores it nor changes it.
        /// </summary>
        public virtual bool AddInConf(string iP, int port, string userData, int timeOut)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("AddInConf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.AddInConf(iP, port, userData, timeOut);
        }

        /// <summary>
        /// The int comes straight from the control; this wrapper defines no unit for it.
        /// </summary>
        public virtual int GetInBoundDataRate()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetInBoundDataRate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetInBoundDataRate();
        }

        public virtual int GetOutBoundDataRate()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetOutBoundDataRate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetOutBoundDataRate();
        }

        /// <summary>
        /// The byte total is passed through as the control's int, with no conversion or clamping in
        /// between.
        /// </summary>
        public virtual int GetInBoundTotalBytes()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetInBoundTotalBytes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetInBoundTotalBytes();
        }

        public virtual int GetOutBoundTotalBytes()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetOutBoundTotalBytes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetOutBoundTotalBytes();
        }

        /// <summary>
        /// mute is forwarded unchanged and the control's bool result is returned as is.
        /// </summary>
        public virtual bool MuteSpk(bool mute)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("MuteSpk", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.MuteSpk(mute);
        }

        public virtual bool MuteMic(bool mute)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("MuteMic", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.MuteMic(mute);
        }

        /// <summary>
        /// Performs only a query and a pass-through; nothing is cached here, so every call reaches
        /// the control.
        /// </summary>
        public virtual bool IsMicBoostEnable()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("IsMicBoostEnable", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.IsMicBoostEnable();
        }

        public virtual bool DisableMicBoost()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DisableMicBoost", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DisableMicBoost();
        }

        public virtual bool EnableMicBoost()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnableMicBoost", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.EnableMicBoost();
        }

        /// <summary>
        /// Like the other void wrappers, this gives the caller no result beyond the exception
        /// thrown when ocx is null.
        /// </summary>
        public virtual void EnableNotAvailableState()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnableNotAvailableState", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.EnableNotAvailableState();
        }

        public virtual void DisableNotAvailableState()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DisableNotAvailableState", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.DisableNotAvailableState();
        }

        public virtual void EnableBusyState()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnableBusyState", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.EnableBusyState();
        }

        public virtual void DisableBusyState()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DisableBusyState", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.DisableBusyState();
        }

        /// <summary>
        /// The key string reaches the control unaltered; the wrapper neither keeps a copy nor
        /// checks it.
        /// </summary>
        public virtual bool SetLicenceKey(string licenceKey)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SetLicenceKey", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SetLicenceKey(licenceKey);
        }

        /// <summary>
        /// Returns the control's int as is; the wrapper attaches no meaning to particular values.
        /// </summary>
        public virtual int GetObjectError()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetObjectError", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetObjectError();
        }

        /// <summary>
        /// All four arguments are forwarded in the order received; toIP and toPort are not checked
        /// here.
        /// </summary>
        public virtual bool SendWhisperTextMsg(string textMsg, string toIP, int toPort, string userData)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SendWhisperTextMsg", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SendWhisperTextMsg(textMsg, toIP, toPort, userData);
        }

        public virtual bool SendTextMsg(string textMsg, string userData)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SendTextMsg", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SendTextMsg(textMsg, userData);
        }

        /// <summary>
        /// iP and port are passed through without any lookup or validation in the wrapper.
        /// </summary>
        public virtual bool CancelIncomingCall(string iP, int port)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("CancelIncomingCall", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.CancelIncomingCall(iP, port);
        }

        public virtual bool AcceptIncomingCall(string iP, int port, int timeOut)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("AcceptIncomingCall", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.AcceptIncomingCall(iP, port, timeOut);
        }

        /// <summary>
        /// fileName is handed to the control unchanged; the wrapper does no path checks and opens
        /// no file.
        /// </summary>
        public virtual bool SaveRecordingToWaveFile(string fileName)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SaveRecordingToWaveFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SaveRecordingToWaveFile(fileName);
        }

        public virtual bool ResetRecording()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("ResetRecording", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ResetRecording();
        }

        public virtual bool StopRecording()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("StopRecording", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.StopRecording();
        }

        /// <summary>
        /// The recording methods keep no state in the wrapper, so any order of StartRecording,
        /// StopRecording, ResetRecording and SaveRecordingToWaveFile is forwarded as called.
        /// </summary>
        public virtual bool StartRecording()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("StartRecording", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.StartRecording();
        }

        public virtual int GetMicVolume()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetMicVolume", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetMicVolume();
        }

        /// <summary>
        /// volume is forwarded without clamping, so any range rule belongs to the control.
        /// </summary>
        public virtual bool SetMicVolume(int volume)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SetMicVolume", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SetMicVolume(volume);
        }

        public virtual int GetSpkVolume()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("GetSpkVolume", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetSpkVolume();
        }

        public virtual bool SetSpkVolume(int volume)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("SetSpkVolume", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SetSpkVolume(volume);
        }

        /// <summary>
        /// Only forwards the call; it changes neither ocx nor the event subscription.
        /// </summary>
        public virtual bool Disconnect()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("Disconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.Disconnect();
        }

        /// <summary>
        /// No connection state is tracked here; repeated Connect calls each go to the control.
        /// </summary>
        public virtual bool Connect(string toIP, int toPort, string userData, int timeOut)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("Connect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.Connect(toIP, toPort, userData, timeOut);
        }

        public virtual bool DisableCryptography()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("DisableCryptography", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DisableCryptography();
        }

        /// <summary>
        /// This wrapper and DisableCryptography take no key; the only key the wrapper forwards is
        /// the one given to Initialize.
        /// </summary>
        public virtual bool EnableCryptography()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("EnableCryptography", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.EnableCryptography();
        }

        /// <summary>
        /// This checks only that ocx exists. It neither clears ocx nor detaches the sink, so after
        /// it runs the wrapper methods still forward calls.
        /// </summary>
        public virtual void UnInitialize()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("UnInitialize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.UnInitialize();
        }

        /// <summary>
        /// The wrapper enforces no call order. listenPort and cryptographyKey go to the control
        /// unchanged, and any order required between Initialize and the other calls is left to the
        /// control.
        /// </summary>
        public virtual bool Initialize(int listenPort, string cryptographyKey)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException("Initialize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.Initialize(listenPort, cryptographyKey);
        }

        /// <summary>
        /// AxHost calls this override to set up event delivery. It reads ocx, so it depends on
        /// AttachInterfaces having already assigned that field.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The multicaster is assigned before the subscription is attempted. If the cookie
                // constructor throws, eventMulticaster is still set and cookie keeps its previous
                // value (null on the first call); the empty catch swallows the exception and the
                // new sink stays unsubscribed.
                eventMulticaster = new AxSelvorixExtendedEventMulticaster(this);
                // This subscribes the multicaster to the _DSelvorixExtendedEvents connection point
                // of ocx. The cookie is kept so DetachSink can unsubscribe the same connection.
                cookie = new AxHost.ConnectionPointCookie(ocx, eventMulticaster, typeof(_DSelvorixExtendedEvents));
            }
            catch
            {
            }
        }

        /// <summary>
        /// Reverses CreateSink. The null check covers a CreateSink that never stored a cookie.
        /// cookie is not reset afterward, so it still refers to the disconnected connection, and
        /// any exception from Disconnect is swallowed.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                if (cookie != null)
                {
                    cookie.Disconnect();
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// GetOcx returns the underlying object and the cast binds it to the typed interface. If
        /// the cast throws, the catch leaves ocx as it was (null on a fresh control), and every
        /// wrapper method then throws InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                ocx = (FenneTix._DSelvorixExtended)GetOcx();
            }
            catch
            {
            }
        }


        /// <summary>
        /// Invokes the chain in the order handlers were attached, on the calling thread. If a
        /// handler throws, the later handlers do not run and the exception goes to the caller. The
        /// null check skips the call when nothing is attached.
        /// </summary>
        internal void RaiseOnOnWhisperTextEvent(object sender, _DSelvorixExtendedEvents_OnWhisperTextEventEvent e)
        {
            if (whisperTextEventHandler != null)
            {
                whisperTextEventHandler(sender, e);
            }
        }

        /// <summary>
        /// Same as RaiseOnOnWhisperTextEvent, but reads addConferenceEventHandler; sender and e
        /// reach every handler unchanged.
        /// </summary>
        internal void RaiseOnOnAddConferenceEvent(object sender, _DSelvorixExtendedEvents_OnAddConferenceEventEvent e)
        {
            if (addConferenceEventHandler != null)
            {
                addConferenceEventHandler(sender, e);
            }
        }

        /// <summary>
        /// Same null-checked invoke for connectionEventHandler.
        /// </summary>
        internal void RaiseOnOnConnectionEvent(object sender, _DSelvorixExtendedEvents_OnConnectionEventEvent e)
        {
            if (connectionEventHandler != null)
            {
                connectionEventHandler(sender, e);
            }
        }

        /// <summary>
        /// e is passed by reference and not copied, so a handler that changes its public fields
        /// changes what later handlers in the chain see.
        /// </summary>
        internal void RaiseOnOnTextEvent(object sender, _DSelvorixExtendedEvents_OnTextEventEvent e)
        {
            if (textEventHandler != null)
            {
                textEventHandler(sender, e);
            }
        }

        /// <summary>
        /// Same null-checked invoke for statusEventHandler, the class's DefaultEvent.
        /// </summary>
        internal void RaiseOnOnStatusEvent(object sender, _DSelvorixExtendedEvents_OnStatusEventEvent e)
        {
            if (statusEventHandler != null)
            {
                statusEventHandler(sender, e);
            }
        }
    }

    /// <summary>
    /// Event data for OnWhisperTextEvent: public, mutable fields set by the constructor with no
    /// validation, so the string fields may be null.
    /// </summary>
    public class _DSelvorixExtendedEvents_OnWhisperTextEventEvent
    {
        public string textMsg;
        public string iP;
        public int port;
        public string userData;

        /// <summary>
        /// Copies each argument into the field of the same name; nothing is trimmed or checked.
        /// </summary>
        public _DSelvorixExtendedEvents_OnWhisperTextEventEvent(string textMsg, string iP, int port, string userData)
        {
            this.textMsg = textMsg;
            this.iP = iP;
            this.port = port;
            this.userData = userData;
        }
    }

    /// <summary>
    /// Event data for OnAddConferenceEvent; it has the same shape as the connection event data but
    /// is a separate type, so the two cannot be swapped.
    /// </summary>
    public class _DSelvorixExtendedEvents_OnAddConferenceEventEvent
    {
        public string iP;
        public int port;
        public string userData;

        public _DSelvorixExtendedEvents_OnAddConferenceEventEvent(string iP, int port, string userData)
        {
            this.iP = iP;
            this.port = port;
            this.userData = userData;
        }
    }

    /// <summary>
    /// Event data for OnConnectionEvent, holding the peer's iP, port and userData exactly as given
    /// to the constructor.
    /// </summary>
    public class _DSelvorixExtendedEvents_OnConnectionEventEvent
    {
        public string iP;
        public int port;
        public string userData;

        public _DSelvorixExtendedEvents_OnConnectionEventEvent(string iP, int port, string userData)
        {
            this.iP = iP;
            this.port = port;
            this.userData = userData;
        }
    }

    /// <summary>
    /// Event data for OnTextEvent; it has the same fields as the whisper event data but is a
    /// distinct type.
    /// </summary>
    public class _DSelvorixExtendedEvents_OnTextEventEvent
    {
        public string textMsg;
        public string iP;
        public int port;
        public string userData;

        public _DSelvorixExtendedEvents_OnTextEventEvent(string textMsg, string iP, int port, string userData)
        {
            this.textMsg = textMsg;
            this.iP = iP;
            this.port = port;
            this.userData = userData;
        }
    }

    /// <summary>
    /// Event data for OnStatusEvent; the only data class without userData.
    /// </summary>
    public class _DSelvorixExtendedEvents_OnStatusEventEvent
    {
        /// <summary>
        /// Holds the raw int given to the constructor; no named values for it are defined here.
        /// </summary>
        public int statusCode;
        public string iP;
        public int port;

        public _DSelvorixExtendedEvents_OnStatusEventEvent(int statusCode, string iP, int port)
        {
            this.statusCode = statusCode;
            this.iP = iP;
            this.port = port;
        }
    }

    /// <summary>
    /// Each delegate below takes the sender and one event-argument object. It is the type of the
    /// matching event on AxSelvorixExtended.
    /// </summary>
    public delegate void _DSelvorixExtendedEvents_OnAddConferenceEventEventHandler(object sender, _DSelvorixExtendedEvents_OnAddConferenceEventEvent e);

    /// <summary>
    /// Type of OnConnectionEvent and of the connectionEventHandler field.
    /// </summary>
    public delegate void _DSelvorixExtendedEvents_OnConnectionEventEventHandler(object sender, _DSelvorixExtendedEvents_OnConnectionEventEvent e);

    /// <summary>
    /// Type of OnStatusEvent and of the statusEventHandler field.
    /// </summary>
    public delegate void _DSelvorixExtendedEvents_OnStatusEventEventHandler(object sender, _DSelvorixExtendedEvents_OnStatusEventEvent e);

    /// <summary>
    /// Type of OnTextEvent and of the textEventHandler field.
    /// </summary>
    public delegate void _DSelvorixExtendedEvents_OnTextEventEventHandler(object sender, _DSelvorixExtendedEvents_OnTextEventEvent e);

    /// <summary>
    /// Type of OnWhisperTextEvent and of the whisperTextEventHandler field.
    /// </summary>
    public delegate void _DSelvorixExtendedEvents_OnWhisperTextEventEventHandler(object sender, _DSelvorixExtendedEvents_OnWhisperTextEventEvent e);
}
