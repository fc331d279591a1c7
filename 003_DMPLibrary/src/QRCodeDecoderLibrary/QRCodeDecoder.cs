using System;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using DirectShow;

namespace QRCodeDecoderLibrary
{
    /// <summary>
    /// Methods of a ComImport interface are called by vtable slot, so they must stay in the native
    /// declaration order. Inserting, removing or reordering one calls the wrong native method. The
    /// GUID must be the native IID, or the cast to this interface fails.
    /// </summary>
    [ComImport, Guid("56a86891-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface IPin
    {
        /// <summary>
        /// With PreserveSig the HRESULT comes back as an int and is never thrown, so every caller
        /// must check for negative values.
        /// </summary>
        [PreserveSig]
        int Connect([In] IPin pReceivePin, [In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt);
        [PreserveSig]
        int ReceiveConnection([In] IPin pReceivePin, [In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt);
        [PreserveSig]
        int Disconnect();
        [PreserveSig]
        int ConnectedTo(out IPin ppPin);
        [PreserveSig]
        int ConnectionMediaType([Out, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt);
        [PreserveSig]
        int QueryPinInfo(out PinInfo pInfo);
        [PreserveSig]
        int QueryDirection(out PinDirection pPinDir);
        [PreserveSig]
        int QueryId([MarshalAs(UnmanagedType.LPWStr)] out string Id);
        [PreserveSig]
        int QueryAccept([In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt);
        [PreserveSig]
        int EnumMediaTypes(out IEnumMediaTypes ppEnum);
        /// <summary>
        /// SizeParamIndex 1 ties the array length to nPin. On input it is the array capacity, and
        /// on output it is the number of pins written.
        /// </summary>
        [PreserveSig]
        int QueryInternalConnections([Out, MarshalAs(UnmanagedType.LPArray, ArraySubType = UnmanagedType.IUnknown, SizeParamIndex = 1)] IPin[] ppPins, [In, Out] ref int nPin);
        [PreserveSig]
        int EndOfStream();
        [PreserveSig]
        int BeginFlush();
        [PreserveSig]
        int EndFlush();
        /// <summary>
        /// tStart and tStop are REFERENCE_TIME values in 100-nanosecond units, so one second is
        /// 10,000,000.
        /// </summary>
        [PreserveSig]
        int NewSegment([In] long tStart, [In] long tStop, [In] double dRate);
    }

    /// <summary>
    /// Callbacks arrive on the graph's streaming thread, not the UI thread, and must return quickly
    /// or capture stalls.
    /// </summary>
    [ComImport, Guid("0579154A-2B53-4994-B0D0-E773148EFF85"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface ISampleGrabberCB
    {
        /// <summary>
        /// This method is called for every sample that arrives on the sample grabber.
        /// </summary>
        /// <param name="SampleTime">
        /// Start time of the sample, same as the filtergraph's reference clock (which you 
        /// can view as the media position).
        /// </param>
        /// <param name="pSample">The sample that has been received by the sample grabber.</param>
        [PreserveSig]
        int SampleCB(double SampleTime, IMediaSample pSample);

        /// <summary>
        /// This method is called for every sample that arrives on the sample grabber
        /// (only if BufferCB is specified in ISampleGrabber.SetCallback).
        /// </summary>
        /// <param name="SampleTime">Start time of the sample, 
        /// same as the filtergraph's reference clock (which you 
        /// can view as the media position).</param>
        /// <param name="pBuffer">Sample data in an unmanaged buffer.</param>
        /// <param name="BufferLen">Length of data (in bytes).</param>
        [PreserveSig]
        int BufferCB(double SampleTime, IntPtr pBuffer, int BufferLen);
    }

    [ComImport, Guid("6B652FFF-11FE-4fce-92AD-0266B5D7C78F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface ISampleGrabber
    {
        [PreserveSig]
        int SetOneShot([In, MarshalAs(UnmanagedType.Bool)] bool OneShot);
        [PreserveSig]
        int SetMediaType([In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt);
        [PreserveSig]
        int GetConnectedMediaType([Out, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt);
        [PreserveSig]
        int SetBufferSamples([In, MarshalAs(UnmanagedType.Bool)] bool BufferThem);
        /// <summary>
        /// Passing IntPtr.Zero as pBuffer returns the required size in pBufferSize. Buffering must
        /// be turned on with SetBufferSamples(true) before this returns data.
        /// </summary>
        [PreserveSig]
        int GetCurrentBuffer(ref int pBufferSize, IntPtr pBuffer);
        [PreserveSig]
        int GetCurrentSample(out IMediaSample ppSample);
        /// <summary>
        /// WhichMethodToCallback 0 selects SampleCB and 1 selects BufferCB.
        /// </summary>
        [PreserveSig]
        int SetCallback(ISampleGrabberCB pCallback, int WhichMethodToCallback);
    }

    [ComImport, Guid("8f537d09-f85e-4414-b23b-502e54c79927"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface IVMRWindowlessControl9
    {
        [PreserveSig]
        int GetNativeVideoSize(out int lpWidth, out int lpHeight, out int lpARWidth, out int lpARHeight);
        [PreserveSig]
        int GetMinIdealVideoSize(out int lpWidth, out int lpHeight);
        [PreserveSig]
        int GetMaxIdealVideoSize(out int lpWidth, out int lpHeight);
        [PreserveSig]
        int SetVideoPosition([In] DsRect lpSRCRect, [In] DsRect lpDSTRect);
        [PreserveSig]
        int GetVideoPosition([Out] DsRect lpSRCRect, [Out] DsRect lpDSTRect);
        [PreserveSig]
        int GetAspectRatioMode(out VMR9AspectRatioMode lpAspectRatioMode);
        [PreserveSig]
         int SetAspectRatioMode([In] VMR9AspectRatioMode AspectRatioMode);
        [PreserveSig]
         int SetVideoClippingWindow([In] IntPtr hwnd);
        [PreserveSig]
         int RepaintVideo([In]  IntPtr hwnd, [In] IntPtr hdc);
        [PreserveSig]
         int DisplayModeChanged();
        [PreserveSig]
         int GetCurrentImage(out IntPtr lpDib);
        [PreserveSig]
         int SetBorderColor([In] int Clr);
        [PreserveSig]
         int GetBorderColor(out int lpClr);
    }

    [ComImport, Guid("5a804648-4f66-4867-9c43-4f5c822cf1b8"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface IVMRFilterConfig9
    {
        [PreserveSig]
        int SetImageCompositor([In] IVMRImageCompositor9 lpVMRImgCompositor);
        /// <summary>
        /// Must be called before any pin of the renderer is connected.
        /// </summary>
        [PreserveSig]
        int SetNumberOfStreams([In] int dwMaxStreams);
        [PreserveSig]
        int GetNumberOfStreams(out int pdwMaxStreams);
        [PreserveSig]
        int SetRenderingPrefs([In] VMR9RenderPrefs dwRenderFlags);
        [PreserveSig]
        int GetRenderingPrefs(out VMR9RenderPrefs pdwRenderFlags);
        /// <summary>
        /// The rendering mode must be set before the filter's pins are connected.
        /// </summary>
        [PreserveSig]
        int SetRenderingMode([In] VMR9Mode Mode);
        [PreserveSig]
        int GetRenderingMode(out VMR9Mode Mode);
    }

    /// <summary>
    /// Support flags of a kernel streaming property.
    /// </summary>
    public enum KSPropertySupport
    {
        /// <summary>The property can be read.</summary>
        Get = 1,
        /// <summary>The property can be written.</summary>
        Set = 2
    }

    /// <summary>
    /// An enumerated type for Connected status of a pin
    /// </summary>
    public enum PinConnectedStatus
    {
        /// <summary>The pin is unconnected.</summary>
        Unconnected = 0,
        /// <summary>The pin is connected.</summary>
        Connected = 1
    };

    /// <summary>
    /// Flags used with IPin.QueryDirection.
    /// </summary>
    public enum PinDirection
    {
        /// <summary>The pin is an input pin.</summary>
        Input = 0,
        /// <summary>The pin is an output pin.</summary>
        Output = 1
    };

    /// <summary>
    /// Aspect ratio mode.
    /// </summary>
    public enum VMR9AspectRatioMode
    {
        /// <summary>Do not preserve the video aspect ratio.</summary>
        None = 0x0000,
        /// <summary>Letterbox the video in normal modes and pan and scan the video in full-screen modes.</summary>
        LetterBox = 0x0001,
    }

    [Flags]
    public enum VMR9Mode
    {
        None = 0x0000,
        Windowed = 0x0001,
        Windowless = 0x0002,
        Renderless = 0x0004
    }

    [Flags]
    public enum VMR9RenderPrefs
    {
        None = 0x0000,
        DoNotRenderBorder = 0x0001,
    }


}
