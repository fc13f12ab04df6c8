/*
 * Declares what a PTZ camera controller must offer: ConnectPTZ takes the camera's address, index,
 * brand, PTZ type, credentials, codec and a DigitalPreset, and the interface also has members for
 * moving, stopping, presets, position and errors. A delegate type for PTZ feedback events is
 * declared alongside it.
 */
using System;
using PelneMex;
namespace SELRABEX.Interfaces
{
        public interface IPTZController
        {
            string GetLastPTZError();
            void ConnectPTZ(string NVRIP, int CamIndex, string Brand,CommonLib.EPtzType mPTZType,string UserName,string Password,CommonLib.VideoCodec Codec, DigitalPreset DigPreset,bool pbEncrypted);
            void DisconnectPTZ();
            string CurrentPTZCamera();
            Boolean IsPTZConnected();
            void Move(int idir, long speed);
            VOID StopAll();
            VOID Preset(long number);
            VOID SetPreset(long number);
            string GetPosition();
            VOID DisposeController();
        }
        

        //PTZ feedback相关
        #region Travel to any PTZ Position event implementation
        public delegate void PTZFeedBackEventHandler(object sender, PTZFeedBackEventArgs e);

        #endregion Travel to any PTZ Position event implementation
}
