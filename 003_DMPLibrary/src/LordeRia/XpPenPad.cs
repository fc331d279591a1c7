/*
 * Wraps the native signature-pad API. openPad opens the device, reads its description into DevInfo
 * and registers DataPacketHandler as the packet callback. Each pen packet updates the last button
 * and pressure values and is forwarded to SignatureEvent. fermerPad closes the device, effacer
 * clears it, and setMouseControl passes a flag to the native mouse-control call.
 */
using System;

using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Windows;
using System.Resources;
using System.Threading;

namespace LordeRia
{
    /// <summary>
    /// Pilote de la tablette XP-PEN
    /// </summary>
    public class XpPenPad
    {

        #region Delegate

        public delegate void SignatureDataEventHandler(SignAPI.DATAPACKET packet);

        #endregion

        #region Private member

        /// <summary>
        /// 注册委托
        /// </summary>
        static SignAPI.DATAPACKETPRCO Delegate_DataPacket;
        static SignAPI.DEVNOTIFYPROC Delegate_Notify;

        /// <summary>
        /// HandleDataProc
        /// </summary>
        private int  HandleDataProc = 0;
        private int  HandleNotifyProc = 0;
        private bool isPenButtonPressed;
        private ushort LastPenButton;
        private int LastPenPressure;
        #endregion

        #region Public properties
        /// <summary>
        /// Device infos
        /// </summary>
        public SignAPI.TABLET_DEVICEINFO DevInfo;
        #endregion
        #region Public method

        /// <summary>
        /// Open XP-PEN 
        /// </summary>
        /// <returns></returns>
        public bool openPad(int width, int height)
        {
            int ret;
            // Any exception from opening the device, including the native library failing to load,
            // is reported as false.
            try
            {
                ret = SignAPI.Win32SignAPI.signOpenDevice();
            }
            catch(Exception e)
            {
                return false;
            }
            
            // Zero from signOpenDevice means success; only then are the device info read and the
            // callback registered.
            if (ret == 0)
            {
                //读取设备信息
                SignAPI.Win32SignAPI.signGetDeviceInfo(ref DevInfo);

                // The static field keeps the delegate reachable while native code holds it as a
                // callback, so it is not collected between packets.
                Delegate_DataPacket = DataPacketHandler;
                SignAPI.Win32SignAPI.signRegisterDataCallBack(Delegate_DataPacket);
                return true;
            }
            return false;
        }
        private int PenWidth = 5;
        private Color PenColor = Color.Black;
        private PointF LastPt = new PointF(0, 0);
        

        public void fermerPad()
        {
            if (HandleDataProc > 0)
                SignAPI.Win32SignAPI.signUnregisterDataCallBack(HandleDataProc);
			
            // Closing runs on a background thread so the caller does not wait on the native call,
            // and that thread does not keep the process alive at exit.
            new Thread(() =>
            {
                SignAPI.Win32SignAPI.signCloseDevice();
            }) { IsBackground = true }.Start();
        }

        public void effacer()
        {
            SignAPI.Win32SignAPI.signClean();
        }
        #endregion
        #region PenAPI
        /// <summary>
        /// Pen Datapacket
        /// </summary>
        /// <param name="packet">Pen message</param>
        /// <returns>int</returns>
        public int DataPacketHandler(SignAPI.DATAPACKET packet)
        {
            // Non-pen events, and packets that arrive with no subscriber, are dropped; 0 is
            // returned in every case.
            if (packet.eventtype == SignAPI.EventType.EventType_Pen && SignatureEvent != null)
            {
                PenButtonEvent(packet.button);
                PenPressureEvent(packet.pressure);
                SignatureEvent.Invoke(packet);
            }
            return 0;
        }
        public SignatureDataEventHandler SignatureEvent;
        #endregion
        #region Utils
        public void PenButtonEvent(ushort value)
        {
            if (value != LastPenButton)
            {
                // Only a change of button value updates the state. A value above 2, such as 3,
                // counts as pressed; 0, 1 or 2 does not.
                isPenButtonPressed = value > 2;
                LastPenButton = value;
            }
        }
        public void PenPressureEvent(int value)
        {
            if (value != LastPenPressure)
                LastPenPressure = value;
        }
        public void setMouseControl(bool control)
        {
            SignAPI.Win32SignAPI.signMouseControl(control);
        }
        #endregion
    }
}
