Partial Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TimeSpan_Lbl As System.Windows.Forms.Label
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents zBtnSingleStep As ZButton.ZButton
    Friend WithEvents AdMpegVideoCtrl As PelneMex.VideoControls.ADMpegVideo
    Friend WithEvents jpegVideo_Picture As System.Windows.Forms.PictureBox
    Friend WithEvents AccPlayback As ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl
    Friend WithEvents zbtnStop As ZButton.ZButton
End Class
