/*
 * Binds the signature pad driver library through P/Invoke. The enums mirror the driver's numeric
 * codes, the structs use sequential layout so they match native memory, and the delegates define
 * the callbacks the driver can invoke. Pen data arrives through a DATAPACKETPRCO passed to
 * signRegisterDataCallBack, and device details are written into a TABLET_DEVICEINFO by
 * signGetDeviceInfo.
 */
using System;
using System.Runtime.InteropServices;

namespace SignAPI
{
    public enum DeviceStatus
    {
        DeviceStatus_Disconnected = 0,
        DeviceStatus_Connected = 1,
        DeviceStatus_Sleep = 2,
        DeviceStatus_Awake = 3
    }

    public enum DeviceRunMode
    {
        DeviceRunMode_Mouse = 1,
        DeviceRunMode_Pen = 2,
        DeviceRunMode_MousePen = 3,
        DeviceRunMode_StdPen = 4
    }

    public enum EventType
    {
        EventType_Pen = 1,
        EventType_Key = 2,
        EventType_Eraser = 3,
        EventType_Wheel = 4,
        /// <summary>
        /// 254 selects every event kind, unlike the single-kind values 1 to 4.
        /// </summary>
        EventType_ALL = 254,
        /// <summary>
        /// An alias for EventType_Pen (1). Both names compare equal, and ToString may return either
        /// name.
        /// </summary>
        PACKET_DATA = EventType_Pen
    }

    public enum PenStatus
    {
        PenStatus_Hover = 0,
        PenStatus_Down = 1,
        PenStatus_Move = 2,
        PenStatus_Up = 3,
        PenStatus_Leave = 4,
        /// <summary>
        /// Aliases of Down (1) and Up (3). They add no new states.
        /// </summary>
        PACKET_PENDOWN = PenStatus_Down,
        PACKET_PENUP = PenStatus_Up,
    }

    public enum KeyStatus
    {
        KeyStatus_Up = 0,
        KeyStatus_Down = 1,
    }

    public enum TouchStatus
    {
        TouchStatus_Up = 0,
        TouchStatus_Down = 1,
        TouchStatus_Move = 2,
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct AXIS
    {
        public Int32 min;
        public Int32 max;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct TABLET_DEVICEINFO
    {
        public AXIS axisX;
        public AXIS axisY;
        public Int32 pressure;

        /// <summary>
        /// A fixed 32-byte block stored inline in the struct, with one byte per char. Unused bytes
        /// come back as '\0' chars, so trim them before showing the text.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32, ArraySubType = UnmanagedType.U1)]
        public char[] vendor;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32, ArraySubType = UnmanagedType.U1)]
        public char[] product;

        public UInt32 version;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32, ArraySubType = UnmanagedType.U1)]
        public char[] serialnum;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct RECT
    {
        public Int32 left;
        public Int32 top;
        public Int32 right;
        public Int32 bottom;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct STATUSPACKET
    {
        public Int32 penAlive;
        public Int32 penBattery;
        public Int32 status;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    public struct TOUCHDATA
    {
        /// <summary>
        /// Holds up to ten touch points. One point is read across status, x and y at the same
        /// index, and each element is 4 bytes.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10, ArraySubType = UnmanagedType.U4)]
        public TouchStatus[] status;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10, ArraySubType = UnmanagedType.U4)]
        public UInt32[] x;

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10, ArraySubType = UnmanagedType.U4)]
        public UInt32[] y;
    }

    /// <summary>
    /// The status packet arrives by value, and the returned int goes back to the driver as a 4-byte
    /// integer.
    /// </summary>
    [return: MarshalAs(UnmanagedType.I4)]
    public delegate Int32 DEVNOTIFYPROC([MarshalAs(UnmanagedType.Struct)] STATUSPACKET status);


    [return: MarshalAs(UnmanagedType.I4)]
    public delegate Int32 TOUCHPROC(TOUCHDATA td);

    /// <summary>
    /// The marshaler's function pointer does not keep this delegate alive. Managed code must hold a
    /// reference to the registered instance for as long as the driver may call it, or the garbage
    /// collector can collect it.
    /// </summary>
    [return: MarshalAs(UnmanagedType.I4)]
    public delegate Int32 DATAPACKETPRCO([MarshalAs(UnmanagedType.Struct)] DATAPACKET pktObj);

    /// <summary>One pen event sent by the pad: kind, pen state, button, position and pressure.</summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct DATAPACKET
    {
        /// <summary>
        /// Enums are int-sized, so the layout is two 4-byte fields followed by four 2-byte fields:
        /// 4+4+2×4 = 16 bytes.
        /// </summary>
        public EventType eventtype;
        public PenStatus penstatus;
        public UInt16 button;
        public UInt16 x;
        public UInt16 y;
        public UInt16 pressure;
    }

    /// <summary>
    /// The signature pad's driver library. Every function returns 0 on success.
    /// </summary>
    public static class Win32SignAPI
    {
        /// <summary>
        /// Resolved by file name on the first call. A DllNotFoundException is raised at that call,
        /// not when the class loads.
        /// </summary>
        private const string DLL = "SignAPI.dll";

        [DllImport(DLL)]
        public static extern Int32 signOpenDevice();

        [DllImport(DLL)]
        public static extern Int32 signCloseDevice();

        /// <summary>
        /// Passed by ref, so the driver fills the caller's struct in place.
        /// </summary>
        [DllImport(DLL)]
        public static extern Int32 signGetDeviceInfo(ref TABLET_DEVICEINFO info);

        [DllImport(DLL)]
        public static extern Int32 signRegisterDataCallBack(DATAPACKETPRCO callback);

        [DllImport(DLL)]
        public static extern Int32 signUnregisterDataCallBack(Int32 handle);

        [DllImport(DLL)]
        public static extern Int32 signClean();

        /// <summary>
        /// MarshalAs Bool sends the flag as a 4-byte Win32 BOOL.
        /// </summary>
        [DllImport(DLL)]
        public static extern Int32 signMouseControl([MarshalAs(UnmanagedType.Bool)] bool control);
    }
}
