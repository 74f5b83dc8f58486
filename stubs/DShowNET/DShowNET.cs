// Stand-in for the DirectShow wrapper DShowNET (namespace DShowNET): DirectShow, its capture devices and
// Windows' COM runtime do not exist here. These are the interfaces, structures and GUIDs that AsfStream
// calls (those that FindInterface looks up carry their IID); the COM calls that Mono lacks are in
// DsCom.cs, the objects behind them in Helper.cs and the device enumeration in Device.cs.
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace DShowNET
{
    public static class Clsid
    {
        public static readonly Guid SystemDeviceEnum = new Guid("62BE5D10-60EB-11d0-BD3B-00A0C911CE86");
        public static readonly Guid FilterGraph = new Guid("e436ebb3-524f-11ce-9f53-0020af0ba770");
        public static readonly Guid CaptureGraphBuilder2 = new Guid("BF87B6E1-8C27-11d0-B3F0-00AA003761C5");
    }

    public static class FilterCategory
    {
        public static readonly Guid VideoInputDevice = new Guid("860BB310-5D01-11d0-BD3B-00A0C911CE86");
        public static readonly Guid AudioInputDevice = new Guid("33D9A762-90C8-11d0-BD43-00A0C911CE86");
        public static readonly Guid VideoCompressorCategory = new Guid("33D9A760-90C8-11d0-BD43-00A0C911CE86");
        public static readonly Guid AudioCompressorCategory = new Guid("33D9A761-90C8-11d0-BD43-00A0C911CE86");
    }

    public static class PinCategory
    {
        public static readonly Guid Capture = new Guid("fb6c4281-0353-11d1-905f-0000c0cc16ba");
        public static readonly Guid Preview = new Guid("fb6c4282-0353-11d1-905f-0000c0cc16ba");
    }

    public static class MediaType
    {
        public static readonly Guid Video = new Guid("73646976-0000-0010-8000-00AA00389B71");
        public static readonly Guid Audio = new Guid("73647561-0000-0010-8000-00AA00389B71");
        public static readonly Guid Interleaved = new Guid("73766169-0000-0010-8000-00AA00389B71");
        public static readonly Guid Stream = new Guid("e436eb83-524f-11ce-9f53-0020af0ba770");
    }

    public static class MediaSubType
    {
        public static readonly Guid Asf = new Guid("3DB80F90-9412-11d1-ADED-0000F8754B99");
        public static readonly Guid Avi = new Guid("e436eb88-524f-11ce-9f53-0020af0ba770");
    }

    public static class FindDirection
    {
        public static readonly Guid UpstreamOnly = new Guid("AC798BE0-98E3-11d1-B3F1-00AA003761C5");
    }

    /// <summary>A GUID passed by reference, where null stands for "any".</summary>
    public class DsGuid
    {
        private readonly Guid m_Guid;

        public DsGuid(Guid guid)
        {
            m_Guid = guid;
        }

        public static implicit operator DsGuid(Guid guid)
        {
            return new DsGuid(guid);
        }

        internal Guid Value
        {
            get { return m_Guid; }
        }

        /// <summary>Whether the wanted GUID, or "any" when it is null, fits <paramref name="guid"/>.</summary>
        internal static bool Fits(DsGuid wanted, Guid guid)
        {
            return ReferenceEquals(wanted, null) || wanted.m_Guid == guid;
        }
    }

    public enum PinDirection
    {
        Input,
        Output
    }

    public struct PinInfo
    {
        public IBaseFilter filter;
        public PinDirection dir;
        public string name;
    }

    public enum PhysicalConnectorType
    {
        Video_Tuner = 1,
        Video_Composite,
        Video_SVideo,
        Video_RGB,
        Video_YRYBY,
        Video_SerialDigital,
        Video_ParallelDigital,
        Video_SCSI,
        Video_AUX,
        Video_1394,
        Video_USB,
        Video_VideoDecoder,
        Video_VideoEncoder,
        Video_SCART,
        Video_Black,
        Audio_Tuner = 0x1000,
        Audio_Line,
        Audio_Mic,
        Audio_AESDigital,
        Audio_SPDIFDigital,
        Audio_SCSI,
        Audio_AUX,
        Audio_1394,
        Audio_USB,
        Audio_AudioDecoder
    }

    public enum TunerInputType
    {
        Cable,
        Antenna
    }

    public enum AMTunerSubChannel
    {
        Default = -1
    }

    [Flags]
    public enum WindowStyle
    {
        Caption = 0x00C00000,
        ClipChildren = 0x02000000,
        ClipSiblings = 0x04000000,
        Child = 0x40000000
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct BitmapInfoHeader
    {
        public int Width;
        public int Height;
        public short BitCount;
        public int Compression;
    }

    [StructLayout(LayoutKind.Sequential)]
    public class VideoInfoHeader
    {
        public BitmapInfoHeader BmiHeader;
    }

    [StructLayout(LayoutKind.Sequential)]
    public class VideoStreamConfigCaps
    {
        public Size MaxOutputSize;
    }

    /// <summary>A media type; its format block is a VideoInfoHeader in unmanaged memory.</summary>
    public class AMMediaType
    {
        public Guid majorType;
        public IntPtr formatPtr;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct DsCAUUID
    {
        public int cElems;
        public IntPtr pElems;
    }

    public static class DsUtils
    {
        public static void FreeAMMediaType(AMMediaType mediaType)
        {
            if (mediaType.formatPtr != IntPtr.Zero)
                Marshal.FreeCoTaskMem(mediaType.formatPtr);
            mediaType.formatPtr = IntPtr.Zero;
        }
    }

    public interface IBaseFilter
    {
        int Stop();
        int Pause();
        int Run(long tStart);
        int EnumPins(ref IEnumPins ppEnum);
    }

    public interface IPin
    {
        int QueryPinInfo(ref PinInfo pInfo);
        int QueryDirection(ref PinDirection pPinDir);
    }

    public interface IEnumPins
    {
        int Next(int cPins, IntPtr[] ppPins, ref int pcFetched);
        int Reset();
    }

    public interface IFileSinkFilter
    {
    }

    public interface IGraphBuilder
    {
        int AddFilter(IBaseFilter pFilter, string pName);
        int RemoveFilter(IBaseFilter pFilter);
    }

    public interface IFilterGraph2 : IGraphBuilder
    {
    }

    public interface IMediaControl
    {
        int Run();
        int Stop();
    }

    public interface ICaptureGraphBuilder2
    {
        int SetFiltergraph(IGraphBuilder pfg);
        int SetOutputFileName(ref Guid pType, string lpstrFile, ref IBaseFilter ppbf, out IFileSinkFilter ppSink);
        int FindInterface(DsGuid pCategory, DsGuid pType, IBaseFilter pbf, ref Guid riid, out object ppint);
        int RenderStream(DsGuid pCategory, DsGuid pType, IBaseFilter pSource, IBaseFilter pfCompressor, IBaseFilter pfRenderer);
    }

    public interface IVideoWindow
    {
        int put_Caption(string caption);
        int get_Caption(out string caption);
        int put_WindowStyle(int windowStyle);
        int get_WindowStyle(out int windowStyle);
        int put_Visible(int visible);
        int put_Left(int left);
        int get_Left(out int left);
        int put_Width(int width);
        int get_Width(out int width);
        int put_Top(int top);
        int get_Top(out int top);
        int put_Height(int height);
        int get_Height(out int height);
        int put_Owner(IntPtr owner);
        int get_Owner(out IntPtr owner);
        int SetWindowForeground(int focus);
    }

    [Guid("C6E13340-30AC-11d0-A18C-00A0C9118956")]
    public interface IAMStreamConfig
    {
        int SetFormat(AMMediaType pmt);
        int GetNumberOfCapabilities(out int piCount, out int piSize);
        int GetStreamCaps(int iIndex, out AMMediaType ppmt, IntPtr pSCC);
    }

    public interface ISpecifyPropertyPages
    {
        int GetPages(ref DsCAUUID pPages);
    }

    [Guid("C6E13380-30AC-11d0-A18C-00A0C9118956")]
    public interface IAMCrossbar
    {
        int get_PinCounts(ref int outputPinCount, ref int inputPinCount);
        int CanRoute(int outputPinIndex, int inputPinIndex);
        int Route(int outputPinIndex, int inputPinIndex);
        int get_IsRoutedTo(int outputPinIndex, ref int inputPinIndex);
        int get_CrossbarPinInfo(bool isInputPin, int pinIndex, ref int pinIndexRelated, ref PhysicalConnectorType physicalType);
    }

    [Guid("211A8766-03AC-11d1-8D13-00AA00BD8339")]
    public interface IAMTVTuner
    {
        int put_Channel(int lChannel, AMTunerSubChannel lVideoSubChannel, AMTunerSubChannel lAudioSubChannel);
        int get_Channel(ref int plChannel, ref int plVideoSubChannel, ref int plAudioSubChannel);
        int put_CountryCode(int lCountryCode);
        int get_CountryCode(ref int plCountryCode);
        int put_InputType(int lIndex, TunerInputType inputType);
        int get_InputType(int lIndex, ref TunerInputType pInputType);
    }

    public interface IAMAnalogVideoDecoder
    {
        int get_AvailableTVFormats(ref long lAnalogVideoStandard);
        int put_TVFormat(long lAnalogVideoStandard);
        int get_TVFormat(ref long plAnalogVideoStandard);
    }

    public interface IAMAudioInputMixer
    {
        int put_Enable(bool fEnable);
        int get_Enable(ref bool pfEnable);
    }
}
