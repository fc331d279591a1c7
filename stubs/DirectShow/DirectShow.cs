// Stand-in for the DirectShow interop types (COM, Windows only) that QRCodeDecoderLibrary uses:
// the media type, the rectangle, the pin information, and the media sample, media type enumerator
// and VMR-9 compositor interfaces, laid out as the Windows SDK declares them.
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace DirectShow
{
    [StructLayout(LayoutKind.Sequential)]
    public class AMMediaType
    {
        public Guid majorType;
        public Guid subType;
        [MarshalAs(UnmanagedType.Bool)] public bool fixedSizeSamples;
        [MarshalAs(UnmanagedType.Bool)] public bool temporalCompression;
        public int sampleSize;
        public Guid formatType;
        public IntPtr unkPtr;
        public int formatSize;
        public IntPtr formatPtr;
    }

    [StructLayout(LayoutKind.Sequential)]
    public class DsRect
    {
        public int left;
        public int top;
        public int right;
        public int bottom;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    public struct PinInfo
    {
        /// <summary>
        /// Kept as a bare IUnknown object and an int, where the SDK's PIN_INFO holds an IBaseFilter
        /// pointer and a PIN_DIRECTION (0 input, 1 output), so callers cast the filter and compare
        /// the raw direction value themselves.
        /// </summary>
        [MarshalAs(UnmanagedType.IUnknown)] public object filter;
        public int dir;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)] public string name;
    }

    [ComImport, Guid("56a8689a-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface IMediaSample
    {
        [PreserveSig] int GetPointer(out IntPtr ppBuffer);
        [PreserveSig] int GetSize();
        [PreserveSig] int GetTime(out long pTimeStart, out long pTimeEnd);
        [PreserveSig] int SetTime([In] ref long pTimeStart, [In] ref long pTimeEnd);
        [PreserveSig] int IsSyncPoint();
        [PreserveSig] int SetSyncPoint([In, MarshalAs(UnmanagedType.Bool)] bool bIsSyncPoint);
        [PreserveSig] int IsPreroll();
        [PreserveSig] int SetPreroll([In, MarshalAs(UnmanagedType.Bool)] bool bIsPreroll);
        [PreserveSig] int GetActualDataLength();
        [PreserveSig] int SetActualDataLength([In] int len);
        [PreserveSig] int GetMediaType([MarshalAs(UnmanagedType.LPStruct)] out AMMediaType ppMediaType);
        [PreserveSig] int SetMediaType([In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pMediaType);
        [PreserveSig] int IsDiscontinuity();
        [PreserveSig] int SetDiscontinuity([In, MarshalAs(UnmanagedType.Bool)] bool bDiscontinuity);
        [PreserveSig] int GetMediaTime(out long pTimeStart, out long pTimeEnd);
        [PreserveSig] int SetMediaTime([In] ref long pTimeStart, [In] ref long pTimeEnd);
    }

    [ComImport, Guid("89c31040-846b-11ce-97d3-00aa0055595a"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface IEnumMediaTypes
    {
        [PreserveSig] int Next([In] int cMediaTypes, [Out, MarshalAs(UnmanagedType.LPArray, SizeParamIndex = 0)] IntPtr[] ppMediaTypes, [In] IntPtr pcFetched);
        [PreserveSig] int Skip([In] int cMediaTypes);
        [PreserveSig] int Reset();
        [PreserveSig] int Clone(out IEnumMediaTypes ppEnum);
    }

    [ComImport, Guid("4a5c89eb-df51-4654-ac2a-e48e02bbabf6"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), SuppressUnmanagedCodeSecurity]
    public interface IVMRImageCompositor9
    {
        [PreserveSig] int InitCompositionDevice([In] IntPtr pD3DDevice);
        [PreserveSig] int TermCompositionDevice([In] IntPtr pD3DDevice);
        [PreserveSig] int SetStreamMediaType([In] int dwStrmID, [In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmt, [In, MarshalAs(UnmanagedType.Bool)] bool fTexture);
        [PreserveSig] int CompositeImage([In] IntPtr pD3DDevice, [In] IntPtr pddsRenderTarget, [In, MarshalAs(UnmanagedType.LPStruct)] AMMediaType pmtRenderTarget, [In] long rtStart, [In] long rtEnd, [In] int dwClrBkGnd, [In] IntPtr pVideoStreamInfo, [In] int cStreams);
    }
}
