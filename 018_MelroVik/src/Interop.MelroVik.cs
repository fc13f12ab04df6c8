#pragma warning disable 1591

namespace MelroVik
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>The IVelnerioVDBStreamImp interface.</summary>
    [ComImport, Guid("3E4F3F62-174C-11D2-991E-0080C8666E6D"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBStreamImp
    {
        /// <summary>The OpenFromFile method.</summary>
        /// <param name="bstrFileName">The bstrFileName parameter.</param>
        [DispId(1)]
        void OpenFromFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        /// <summary>Property IsOpen</summary>
        [DispId(2)]
        int IsOpen { [DispId(2)] get; }
        
        /// <summary>The GetNumStreams method.</summary>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(3)]
        int GetNumStreams([In] int lStreamType);
        
        /// <summary>The GetSiteName method.</summary>
        /// <param name="pbstrSiteName">The pbstrSiteName parameter.</param>
        [DispId(4)]
        void GetSiteName([MarshalAs(UnmanagedType.BStr)] ref string pbstrSiteName);
        
        /// <summary>The GetStreamInfo method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pStreamInfo">The pStreamInfo parameter.</param>
        [DispId(5)]
        void GetStreamInfo([In] int lIndex, [In] int lStreamType, [In, MarshalAs(UnmanagedType.IUnknown)] object pStreamInfo);
        
        /// <summary>The GetName method.</summary>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pbstrName">The pbstrName parameter.</param>
        [DispId(6)]
        void GetName([In] int lStream, [In] int lStreamType, [MarshalAs(UnmanagedType.BStr)] ref string pbstrName);
        
        /// <summary>The GetFirstPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [DispId(7)]
        void GetFirstPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The FindFirstKeyPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [DispId(8)]
        void FindFirstKeyPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The FindNextKeyPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        /// <param name="pNextPos">The pNextPos parameter.</param>
        [DispId(9)]
        void FindNextKeyPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pNextPos);
        
        /// <summary>The FindLastKeyPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [DispId(10)]
        void FindLastKeyPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The IncrementPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [DispId(11)]
        void IncrementPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The GetInfo method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        /// <param name="pInfo">The pInfo parameter.</param>
        [DispId(12)]
        void GetInfo([In, MarshalAs(UnmanagedType.IUnknown)] object pPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>The CountFramesForStreams method.</summary>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="lStreamMask">The lStreamMask parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [DispId(13)]
        int CountFramesForStreams([In] int lStreamType, [In] int lStreamMask, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The Close method.</summary>
        [DispId(14)]
        void Close();
    }
    
    /// <summary>The VelnerioVDBStreamImpClass coclass.</summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("3E4F3F64-174C-11D2-991E-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class VelnerioVDBStreamImpClass : VelnerioVDBStreamImp, IVelnerioVDBStreamImp
    {
        /// <summary>The OpenFromFile method.</summary>
        /// <param name="bstrFileName">The bstrFileName parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void OpenFromFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        /// <summary>Property IsOpen</summary>
        [DispId(2)]
        public virtual extern int IsOpen { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(2)] get; }
        
        /// <summary>The GetNumStreams method.</summary>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern int GetNumStreams([In] int lStreamType);
        
        /// <summary>The GetSiteName method.</summary>
        /// <param name="pbstrSiteName">The pbstrSiteName parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void GetSiteName([MarshalAs(UnmanagedType.BStr)] ref string pbstrSiteName);
        
        /// <summary>The GetStreamInfo method.</summary>
        /// <param name="lIndex">The lIndex parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pStreamInfo">The pStreamInfo parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void GetStreamInfo([In] int lIndex, [In] int lStreamType, [In, MarshalAs(UnmanagedType.IUnknown)] object pStreamInfo);
        
        /// <summary>The GetName method.</summary>
        /// <param name="lStream">The lStream parameter.</param>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="pbstrName">The pbstrName parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void GetName([In] int lStream, [In] int lStreamType, [MarshalAs(UnmanagedType.BStr)] ref string pbstrName);
        
        /// <summary>The GetFirstPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void GetFirstPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The FindFirstKeyPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void FindFirstKeyPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The FindNextKeyPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        /// <param name="pNextPos">The pNextPos parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void FindNextKeyPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pNextPos);
        
        /// <summary>The FindLastKeyPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void FindLastKeyPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The IncrementPos method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void IncrementPos([In, MarshalAs(UnmanagedType.IUnknown)] object pPos);
        
        /// <summary>The GetInfo method.</summary>
        /// <param name="pPos">The pPos parameter.</param>
        /// <param name="pInfo">The pInfo parameter.</param>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void GetInfo([In, MarshalAs(UnmanagedType.IUnknown)] object pPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pInfo);
        
        /// <summary>The CountFramesForStreams method.</summary>
        /// <param name="lStreamType">The lStreamType parameter.</param>
        /// <param name="lStreamMask">The lStreamMask parameter.</param>
        /// <param name="pStartPos">The pStartPos parameter.</param>
        /// <param name="pEndPos">The pEndPos parameter.</param>
        /// <returns>A int value.</returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern int CountFramesForStreams([In] int lStreamType, [In] int lStreamMask, [In, MarshalAs(UnmanagedType.IUnknown)] object pStartPos, [In, MarshalAs(UnmanagedType.IUnknown)] object pEndPos);
        
        /// <summary>The Close method.</summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern void Close();
    }
    
    /// <summary>The VelnerioVDBStreamImp coclass.</summary>
    [ComImport, Guid("3E4F3F63-174C-11D2-991E-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBStreamImp : IVelnerioVDBStreamImp
    {
    }
    
    /// <summary>The IVelnerioVDBStreamInfo interface.</summary>
    [ComImport, Guid("3E4F3F65-174C-11D2-991E-0080C8666E6D"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IVelnerioVDBStreamInfo
    {
        /// <summary>Property Stream</summary>
        [DispId(1)]
        short Stream { [DispId(1)] get; }
        
        /// <summary>Property StartDateTime</summary>
        [DispId(2)]
        int StartDateTime { [DispId(2)] get; }
        
        /// <summary>Property EndDateTime</summary>
        [DispId(3)]
        int EndDateTime { [DispId(3)] get; }
        
        /// <summary>Property StreamType</summary>
        [DispId(4)]
        int StreamType { [DispId(4)] get; }
    }
    
    /// <summary>The VelnerioVDBStreamInfoClass coclass.</summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("3E4F3F67-174C-11D2-991E-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class VelnerioVDBStreamInfoClass : VelnerioVDBStreamInfo, IVelnerioVDBStreamInfo
    {
        /// <summary>Property Stream</summary>
        [DispId(1)]
        public virtual extern short Stream { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] get; }
        
        /// <summary>Property StartDateTime</summary>
        [DispId(2)]
        public virtual extern int StartDateTime { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(2)] get; }
        
        /// <summary>Property EndDateTime</summary>
        [DispId(3)]
        public virtual extern int EndDateTime { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(3)] get; }
        
        /// <summary>Property StreamType</summary>
        [DispId(4)]
        public virtual extern int StreamType { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(4)] get; }
    }
    
    /// <summary>The VelnerioVDBStreamInfo coclass.</summary>
    [ComImport, Guid("3E4F3F66-174C-11D2-991E-0080C8666E6D"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface VelnerioVDBStreamInfo : IVelnerioVDBStreamInfo
    {
    }
    
    /// <summary>The _IVelnerioVDBStreamImportEvents interface.</summary>
    [ComImport, Guid("34DD6183-010B-11D6-9AF1-0003477564EB"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _IVelnerioVDBStreamImportEvents
    {
        /// <summary>The OnProgress method.</summary>
        /// <param name="lPercent">The lPercent parameter.</param>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnProgress([In] int lPercent);
        
        /// <summary>The FileSegment method.</summary>
        /// <param name="bstrFileName">The bstrFileName parameter.</param>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void FileSegment([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    }
    
    /// <summary>Event interface _IVelnerioVDBStreamImportEvents_Event</summary>
    [ComEventInterface(typeof(MelroVik._IVelnerioVDBStreamImportEvents), typeof(MelroVik._IVelnerioVDBStreamImportEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IVelnerioVDBStreamImportEvents_Event
    {
        /// <summary>OnProgress event</summary>
        void add_OnProgress(MelroVik._IVelnerioVDBStreamImportEvents_OnProgressEventHandler pDelegate);
        
        void remove_OnProgress(MelroVik._IVelnerioVDBStreamImportEvents_OnProgressEventHandler pDelegate);
        
        /// <summary>FileSegment event</summary>
        void add_FileSegment(MelroVik._IVelnerioVDBStreamImportEvents_FileSegmentEventHandler pDelegate);
        
        void remove_FileSegment(MelroVik._IVelnerioVDBStreamImportEvents_FileSegmentEventHandler pDelegate);
    }
    
    /// <summary>_IVelnerioVDBStreamImportEvents Event Handler</summary>
    [ComVisible(false)]
    public delegate void _IVelnerioVDBStreamImportEvents_OnProgressEventHandler([In] int lPercent);
    
    /// <summary>_IVelnerioVDBStreamImportEvents Event Handler</summary>
    [ComVisible(false)]
    public delegate void _IVelnerioVDBStreamImportEvents_FileSegmentEventHandler([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    
    /// <summary>
    /// Helper class that sinks events for _IVelnerioVDBStreamImportEvents_Event.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class _IVelnerioVDBStreamImportEvents_SinkHelper : MelroVik._IVelnerioVDBStreamImportEvents
    {
        public int m_dwCookie;
        
        public MelroVik._IVelnerioVDBStreamImportEvents_OnProgressEventHandler m_OnProgressDelegate;
        
        public MelroVik._IVelnerioVDBStreamImportEvents_FileSegmentEventHandler m_FileSegmentDelegate;
        
        public void OnProgress(int lPercent)
        {
            if ((this.m_OnProgressDelegate != null))
            {
                this.m_OnProgressDelegate(lPercent);
            }
        }
        
        public void FileSegment(string bstrFileName)
        {
            if ((this.m_FileSegmentDelegate != null))
            {
                this.m_FileSegmentDelegate(bstrFileName);
            }
        }
    }
    
    internal sealed partial class _IVelnerioVDBStreamImportEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still listed and releases the connection point. Dispose calls it.
        /// </summary>
        private void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint != null))
                {
                    foreach (MelroVik._IVelnerioVDBStreamImportEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
            }
            catch (System.Exception)
            {
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
    
    /// <summary>The _IVelnerioStreamEvents interface.</summary>
    [ComImport, Guid("3E4F3F60-174C-11D2-991E-0080C8666E6D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _IVelnerioStreamEvents
    {
        /// <summary>The OnOpenNewReadFile method.</summary>
        /// <param name="bstrFileName">The bstrFileName parameter.</param>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnOpenNewReadFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    }
    
    /// <summary>Event interface _IVelnerioStreamEvents_Event</summary>
    [ComEventInterface(typeof(MelroVik._IVelnerioStreamEvents), typeof(MelroVik._IVelnerioStreamEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IVelnerioStreamEvents_Event
    {
        /// <summary>OnOpenNewReadFile event</summary>
        void add_OnOpenNewReadFile(MelroVik._IVelnerioStreamEvents_OnOpenNewReadFileEventHandler pDelegate);
        
        void remove_OnOpenNewReadFile(MelroVik._IVelnerioStreamEvents_OnOpenNewReadFileEventHandler pDelegate);
    }
    
    /// <summary>_IVelnerioStreamEvents Event Handler</summary>
    [ComVisible(false)]
    public delegate void _IVelnerioStreamEvents_OnOpenNewReadFileEventHandler([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    
    /// <summary>
    /// Helper class that sinks events for _IVelnerioStreamEvents_Event.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class _IVelnerioStreamEvents_SinkHelper : MelroVik._IVelnerioStreamEvents
    {
        public int m_dwCookie;
        
        public MelroVik._IVelnerioStreamEvents_OnOpenNewReadFileEventHandler m_OnOpenNewReadFileDelegate;
        
        public void OnOpenNewReadFile(string bstrFileName)
        {
            if ((this.m_OnOpenNewReadFileDelegate != null))
            {
                this.m_OnOpenNewReadFileDelegate(bstrFileName);
            }
        }
    }
    
    internal sealed partial class _IVelnerioStreamEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still listed and releases the connection point. Dispose calls it.
        /// </summary>
        private void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint != null))
                {
                    foreach (MelroVik._IVelnerioStreamEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
            }
            catch (System.Exception)
            {
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
    
    /// <summary>The _IVelnerioVDBStreamExportEvents interface.</summary>
    [ComImport, Guid("F2D8E904-EE25-11D5-9AF1-0003477564EB"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _IVelnerioVDBStreamExportEvents
    {
        /// <summary>The OnError method.</summary>
        /// <param name="lError">The lError parameter.</param>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnError([In] int lError);
        
        /// <summary>The OnProgress method.</summary>
        /// <param name="lPercent">The lPercent parameter.</param>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnProgress([In] int lPercent);
    }
    
    /// <summary>Event interface _IVelnerioVDBStreamExportEvents_Event</summary>
    [ComEventInterface(typeof(MelroVik._IVelnerioVDBStreamExportEvents), typeof(MelroVik._IVelnerioVDBStreamExportEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IVelnerioVDBStreamExportEvents_Event
    {
        /// <summary>OnError event</summary>
        void add_OnError(MelroVik._IVelnerioVDBStreamExportEvents_OnErrorEventHandler pDelegate);
        
        void remove_OnError(MelroVik._IVelnerioVDBStreamExportEvents_OnErrorEventHandler pDelegate);
        
        /// <summary>OnProgress event</summary>
        void add_OnProgress(MelroVik._IVelnerioVDBStreamExportEvents_OnProgressEventHandler pDelegate);
        
        void remove_OnProgress(MelroVik._IVelnerioVDBStreamExportEvents_OnProgressEventHandler pDelegate);
    }
    
    /// <summary>_IVelnerioVDBStreamExportEvents Event Handler</summary>
    [ComVisible(false)]
    public delegate void _IVelnerioVDBStreamExportEvents_OnErrorEventHandler([In] int lError);
    
    /// <summary>_IVelnerioVDBStreamExportEvents Event Handler</summary>
    [ComVisible(false)]
    public delegate void _IVelnerioVDBStreamExportEvents_OnProgressEventHandler([In] int lPercent);
    
    /// <summary>
    /// Helper class that sinks events for _IVelnerioVDBStreamExportEvents_Event.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class _IVelnerioVDBStreamExportEvents_SinkHelper : MelroVik._IVelnerioVDBStreamExportEvents
    {
        public int m_dwCookie;
        
        public MelroVik._IVelnerioVDBStreamExportEvents_OnErrorEventHandler m_OnErrorDelegate;
        
        public MelroVik._IVelnerioVDBStreamExportEvents_OnProgressEventHandler m_OnProgressDelegate;
        
        public void OnError(int lError)
        {
            if ((this.m_OnErrorDelegate != null))
            {
                this.m_OnErrorDelegate(lError);
            }
        }
        
        public void OnProgress(int lPercent)
        {
            if ((this.m_OnProgressDelegate != null))
            {
                this.m_OnProgressDelegate(lPercent);
            }
        }
    }
    
    internal sealed partial class _IVelnerioVDBStreamExportEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still listed and releases the connection point. Dispose calls it.
        /// </summary>
        private void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((this.m_ConnectionPoint != null))
                {
                    foreach (MelroVik._IVelnerioVDBStreamExportEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
            }
            catch (System.Exception)
            {
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}

#pragma warning restore 1591
