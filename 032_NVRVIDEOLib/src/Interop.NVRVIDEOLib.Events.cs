/*
 * Declares the COM interop surface of an NVR video control library, and holds only declarations
 * with no executable logic or shared state. Delegate types describe camera UI events, most of
 * which carry an Int16 pane index. The dispatch-only interface _INvrVideoCtrlEvents lists the
 * events a COM source can raise on a sink, each identified by its dispatch ID. A further set of
 * delegates mirrors the parameter lists of eight of those events one for one. Seven enums follow;
 * three pairs of them, a MIDL-generated name and a readable name, carry identical members and
 * values, while the command-router enum stands alone.
 */
namespace NVRVIDEOLib
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// _ICameraUIEvents_ResetSpeedEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_ResetSpeedEventEventHandler();
    
    /// <summary>
    /// _ICameraUIEvents_RestartTourEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_RestartTourEventEventHandler([In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_RewindEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_RewindEventEventHandler([In()] int vcrNum, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_RunPatternEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_RunPatternEventEventHandler([In()] int patternNum, [In()] bool repeat, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_RunPresetEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_RunPresetEventEventHandler([In()] int presetNum, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_RunSalvoEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_RunSalvoEventEventHandler([In()] int salvoNum, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_RunTourEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_RunTourEventEventHandler([In()] int tourNum, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_SetMaxSpeedEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_SetMaxSpeedEventEventHandler([In()] System.Int16 nSpeed);
    
    /// <summary>
    /// _ICameraUIEvents_SiteActiveEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_SiteActiveEventEventHandler([In()] int siteNum, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_StopEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_StopEventEventHandler([In()] int vcrNum, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_TiltDownEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_TiltDownEventEventHandler([In()] int speed, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_TiltUpEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_TiltUpEventEventHandler([In()] int speed, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_ZoomInEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_ZoomInEventEventHandler([In()] bool start, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _ICameraUIEvents_ZoomOutEventEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _ICameraUIEvents_ZoomOutEventEventHandler([In()] bool start, [In()] System.Int16 sPane);
    
    /// <summary>
    /// _INvrVideoCtrlEvents interface
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("6298F087-2794-4C36-BFE1-D554D20472B7")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    public interface _INvrVideoCtrlEvents
    {
        
        /// <summary>
        /// The interface is marked InterfaceIsIDispatch (type 2) and FDispatchable (4096), so each
        /// event is invoked late-bound through IDispatch by its DispId rather than through a vtable
        /// slot. InternalCall means no managed body exists here; the sink supplies the
        /// implementation. Dispatch ID 1 is the key that the COM source uses, so renaming the
        /// method is harmless but changing the number breaks the link. The pane-then-camera Int16
        /// pair matches _INvrVideoCtrlEvents_OnPaneSelectEventHandler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void OnPaneSelect([In()] System.Int16 sPane, [In()] System.Int16 sCamera);
        
        /// <summary>
        /// TypeLibFunc 64 is the FHidden flag, which hides this member from type-library browsers.
        /// It is still dispatched normally under ID 2. The signature matches
        /// _INvrVideoCtrlEvents_OnCameraDropEventHandler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void OnCameraDrop([In()] System.Int16 sPane, [In()] System.Int16 sCamera);
        
        /// <summary>
        /// Pane plus an X/Y pair, all Int16, so each coordinate is limited to -32768 through 32767.
        /// The same three-argument order is used by _INvrVideoCtrlEvents_OnRBClickEventHandler, and
        /// swapping X and Y in either place would silently transpose the point.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void OnRBClick([In()] System.Int16 sPane, [In()] System.Int16 sPointX, [In()] System.Int16 sPointY);
        
        /// <summary>
        /// Carries no arguments, so a handler learns only that the event fired;
        /// _INvrVideoCtrlEvents_OnCreatedEventHandler has the same empty signature.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        void OnCreated();
        
        /// <summary>
        /// Has the same empty signature as OnCreated, and its delegate twin is
        /// _INvrVideoCtrlEvents_OnDestroyedEventHandler; the two differ only by dispatch ID, 4
        /// versus 5.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        void OnDestroyed();
        
        /// <summary>
        /// The string is marshalled as a COM BSTR, the length-prefixed string type used by
        /// IDispatch calls. No matching delegate is declared in this file, unlike the events
        /// numbered 1 through 5.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void OnUnexpectedDroppedConnection([In()] [MarshalAs(UnmanagedType.BStr)] string bstrURL);
        
        /// <summary>
        /// Five arguments: an Int16 reason code, a BSTR site, an Int16 camera index, a BSTR camera
        /// and a BSTR reason text. Late-bound calls pass arguments by position, so their order here
        /// must stay aligned with the type library for each value to land in the right parameter.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void OnCameraControlSession([In()] System.Int16 sReason, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrSite, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrCamera, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrReason);
        
        /// <summary>
        /// The third argument is a COM interface pointer marshalled as UnmanagedType.Interface,
        /// passed in alongside the usual pane and camera indices. Its type, VelnerioCCFeatureList,
        /// is declared elsewhere.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        void OnQueryFeatureList([In()] System.Int16 sPane, [In()] System.Int16 sCamera, [In()] [MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] VelnerioCCFeatureList pCamCtrlFeatureList);
        
        /// <summary>
        /// Follows the same pane, camera, interface-pointer pattern as OnQueryFeatureList, with
        /// VelnerioCCQuickViewList as the pointer type and dispatch ID 9.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        void OnQueryQuickViewList([In()] System.Int16 sPane, [In()] System.Int16 sCamera, [In()] [MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] VelnerioCCQuickViewList pCamCtrlQuickViewList);
        
        /// <summary>
        /// Third member of the query trio with the pane, camera, interface-pointer layout, here
        /// typed VelnerioCCPatternList under dispatch ID 10.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void OnQueryPatternList([In()] System.Int16 sPane, [In()] System.Int16 sCamera, [In()] [MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] VelnerioCCPatternList pCamCtrlPatternList);
        
        /// <summary>
        /// A single Int16 value is the only payload, matching
        /// _INvrVideoCtrlEvents_OnFullScreenEventHandler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        void OnFullScreen([In()] System.Int16 nValue);
        
        /// <summary>
        /// Unlike the earlier pane events, the BSTR comes first here and pane and camera follow. A
        /// handler that assumes the pane-first order used by OnPaneSelect would read the wrong
        /// values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        void OnIncidentDrop([In()] [MarshalAs(UnmanagedType.BStr)] string bstrDrop, [In()] System.Int16 sPane, [In()] System.Int16 sCamera);
        
        /// <summary>
        /// Has the same single-Int16 shape as OnFullScreen but a separate dispatch ID, 13. Its
        /// delegate twin is _INvrVideoCtrlEvents_OnZoomEventHandler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        void OnZoom([In()] System.Int16 nValue);
        
        /// <summary>
        /// Uses the same string-then-pane-then-camera order as OnIncidentDrop, with the string
        /// marshalled as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        void OnCameraInfo([In()] [MarshalAs(UnmanagedType.BStr)] string bstrXml, [In()] System.Int16 sPane, [In()] System.Int16 sCamera);
        
        /// <summary>
        /// The port is a 32-bit int rather than Int16. This is also the only event here that puts
        /// the camera before the pane, so positional handling must swap the order relative to the
        /// other events.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        void OnCameraRetry([In()] [MarshalAs(UnmanagedType.BStr)] string bstrURL, [In()] int lPort, [In()] System.Int16 sCamera, [In()] System.Int16 sPane);
        
        /// <summary>
        /// Both arguments are Int16, old value first and new value second;
        /// _INvrVideoCtrlEvents_OnModeChangeEventHandler keeps that same order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        void OnModeChange([In()] System.Int16 sOldMode, [In()] System.Int16 sNewMode);
        
        /// <summary>
        /// Takes the same arguments as OnCameraControlSession with an Int16 pane inserted before
        /// the final BSTR reason, making six in all. Because it has its own dispatch ID, 17, a sink
        /// implementing this interface must provide both session methods, and each is called
        /// independently.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        void OnCameraControlSession2([In()] System.Int16 sReason, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrSite, [In()] System.Int16 sCamera, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrCamera, [In()] System.Int16 sPane, [In()] [MarshalAs(UnmanagedType.BStr)] string bstrReason);
    }
    
    /// <summary>
    /// __MIDL___MIDL_itf_NvrVideo_0000_0001 enum
    /// </summary>
    public enum __MIDL___MIDL_itf_NvrVideo_0000_0001
    {
        
        /// <summary>
        /// eRoleDefault -> 0
        /// </summary>
        eRoleDefault = 0,
        
        /// <summary>
        /// eRoleFocusPane -> 1
        /// </summary>
        eRoleFocusPane = 1,
        
        /// <summary>
        /// eRoleFocusDialog -> 2
        /// </summary>
        eRoleFocusDialog = 2,
        
        /// <summary>
        /// eRoleFocusPanePlayback -> 4
        /// </summary>
        eRoleFocusPanePlayback = 4,
        
        /// <summary>
        /// eRoleAll -> -1
        /// </summary>
        eRoleAll = -1,
    }
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnCameraDropEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnCameraDropEventHandler([In()] System.Int16 sPane, [In()] System.Int16 sCamera);
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnCreatedEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnCreatedEventHandler();
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnDestroyedEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnDestroyedEventHandler();
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnFullScreenEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnFullScreenEventHandler([In()] System.Int16 nValue);
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnModeChangeEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnModeChangeEventHandler([In()] System.Int16 sOldMode, [In()] System.Int16 sNewMode);
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnPaneSelectEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnPaneSelectEventHandler([In()] System.Int16 sPane, [In()] System.Int16 sCamera);
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnRBClickEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnRBClickEventHandler([In()] System.Int16 sPane, [In()] System.Int16 sPointX, [In()] System.Int16 sPointY);
    
    /// <summary>
    /// _INvrVideoCtrlEvents_OnZoomEventHandler delegate
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _INvrVideoCtrlEvents_OnZoomEventHandler([In()] System.Int16 nValue);
    
    /// <summary>
    /// __MIDL___MIDL_itf_NvrVideo_0000_0007 enum
    /// </summary>
    public enum __MIDL___MIDL_itf_NvrVideo_0000_0007
    {
        
        /// <summary>
        /// eImageClassic -> 31457920
        /// </summary>
        eImageClassic = 31457920,
        
        /// <summary>
        /// eImageNTSC -> 31457984
        /// </summary>
        eImageNTSC = 31457984,
        
        /// <summary>
        /// eImagePal -> 37749440
        /// </summary>
        eImagePal = 37749440,
    }
    
    /// <summary>
    /// eDisplayRole enum
    /// </summary>
    public enum eDisplayRole
    {
        
        /// <summary>
        /// eRoleDefault -> 0
        /// </summary>
        eRoleDefault = 0,
        
        /// <summary>
        /// eRoleFocusPane -> 1
        /// </summary>
        eRoleFocusPane = 1,
        
        /// <summary>
        /// eRoleFocusDialog -> 2
        /// </summary>
        eRoleFocusDialog = 2,
        
        /// <summary>
        /// eRoleFocusPanePlayback -> 4
        /// </summary>
        eRoleFocusPanePlayback = 4,
        
        /// <summary>
        /// eRoleAll -> -1
        /// </summary>
        eRoleAll = -1,
    }
    
    /// <summary>
    /// eBaseImage enum
    /// </summary>
    public enum eBaseImage
    {
        
        /// <summary>
        /// eImageClassic -> 31457920
        /// </summary>
        eImageClassic = 31457920,
        
        /// <summary>
        /// eImageNTSC -> 31457984
        /// </summary>
        eImageNTSC = 31457984,
        
        /// <summary>
        /// eImagePal -> 37749440
        /// </summary>
        eImagePal = 37749440,
    }
    
    /// <summary>
    /// __MIDL___MIDL_itf_NvrVideo_0258_0001 enum
    /// </summary>
    public enum __MIDL___MIDL_itf_NvrVideo_0258_0001
    {
        
        /// <summary>
        /// CommandRouter_Local -> 0
        /// </summary>
        CommandRouter_Local = 0,
        
        /// <summary>
        /// CommandRouter_Remote -> 1
        /// </summary>
        CommandRouter_Remote = 1,
        
        /// <summary>
        /// CommandRouter_Publish -> 2
        /// </summary>
        CommandRouter_Publish = 2,
    }
    
    /// <summary>
    /// __MIDL___MIDL_itf_NvrVideo_0260_0001 enum
    /// </summary>
    public enum __MIDL___MIDL_itf_NvrVideo_0260_0001
    {
        
        /// <summary>
        /// eMoveUp -> 0
        /// </summary>
        eMoveUp = 0,
        
        /// <summary>
        /// eMoveDown -> 1
        /// </summary>
        eMoveDown = 1,
        
        /// <summary>
        /// eMoveLeft -> 2
        /// </summary>
        eMoveLeft = 2,
        
        /// <summary>
        /// eMoveRight -> 3
        /// </summary>
        eMoveRight = 3,
    }
    
    /// <summary>
    /// eDirection enum
    /// </summary>
    public enum eDirection
    {
        
        /// <summary>
        /// eMoveUp -> 0
        /// </summary>
        eMoveUp = 0,
        
        /// <summary>
        /// eMoveDown -> 1
        /// </summary>
        eMoveDown = 1,
        
        /// <summary>
        /// eMoveLeft -> 2
        /// </summary>
        eMoveLeft = 2,
        
        /// <summary>
        /// eMoveRight -> 3
        /// </summary>
        eMoveRight = 3,
    }
}
