// AxRemCamControl: stand-in for the remote camera-control ActiveX control "RemCamControl" of the NvrVideo OCX,
// which Mono's AxHost can't show. It is a Control, not an AxHost, compiled into AxInterop.NVRVIDEOLib, with what
// its event multicaster uses: the four events and the methods that raise them. Nothing in the project places
// one on a form or calls it otherwise, so it holds no camera session of its own.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace AxNVRVIDEOLib
{
    public class AxRemCamControl : Control, ISupportInitialize
    {
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        public event _IRemCamControlEvents_OnCameraControlSessionEventHandler OnCameraControlSession;
        public event _IRemCamControlEvents_OnQueryFeatureListEventHandler OnQueryFeatureList;
        public event _IRemCamControlEvents_OnQueryQuickViewListEventHandler OnQueryQuickViewList;
        public event _IRemCamControlEvents_OnQueryPatternListEventHandler OnQueryPatternList;

        internal void RaiseOnOnCameraControlSession(object sender, _IRemCamControlEvents_OnCameraControlSessionEvent e) { if (OnCameraControlSession != null) OnCameraControlSession(sender, e); }
        internal void RaiseOnOnQueryFeatureList(object sender, _IRemCamControlEvents_OnQueryFeatureListEvent e) { if (OnQueryFeatureList != null) OnQueryFeatureList(sender, e); }
        internal void RaiseOnOnQueryQuickViewList(object sender, _IRemCamControlEvents_OnQueryQuickViewListEvent e) { if (OnQueryQuickViewList != null) OnQueryQuickViewList(sender, e); }
        internal void RaiseOnOnQueryPatternList(object sender, _IRemCamControlEvents_OnQueryPatternListEvent e) { if (OnQueryPatternList != null) OnQueryPatternList(sender, e); }
    }
}
