// Stand-in for DirectShow itself (namespace DShowNET.Helper): the filter graph, the capture graph builder,
// the system device enumerator and the filters it hands out. The capture devices are plain stand-ins:
// two video devices (one with crossbar, TV tuner and analog decoder), two audio devices with input mixers,
// and some compressors. Filters connect, run and stop, the file writers create their output file, but no
// samples flow: nothing is captured, rendered or encoded, and the preview window is its settings only.
// Setting the environment variable DSHOWNET_CAPTURE_DEVICES to "none" hides the capture devices.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using DShowNET.Device;
using WindowsMediaLib;
using IBindCtx = System.Runtime.InteropServices.ComTypes.IBindCtx;
using IEnumMoniker = System.Runtime.InteropServices.ComTypes.IEnumMoniker;
using IMoniker = System.Runtime.InteropServices.ComTypes.IMoniker;
using IStream = System.Runtime.InteropServices.ComTypes.IStream;
using FILETIME = System.Runtime.InteropServices.ComTypes.FILETIME;

namespace DShowNET.Helper
{
    internal static class HResult
    {
        public const int S_OK = 0;
        public const int S_FALSE = 1;
        public const int E_NOINTERFACE = unchecked((int)0x80004002);
        public const int E_POINTER = unchecked((int)0x80004003);
        public const int E_FAIL = unchecked((int)0x80004005);
        public const int E_UNEXPECTED = unchecked((int)0x8000FFFF);
        public const int E_INVALIDARG = unchecked((int)0x80070057);
        public const int REGDB_E_CLASSNOTREG = unchecked((int)0x80040154);
        public const int MK_E_UNAVAILABLE = unchecked((int)0x800401E3);
        public const int VFW_E_INVALIDMEDIATYPE = unchecked((int)0x80040200);
        public const int VFW_E_NOT_FOUND = unchecked((int)0x80040216);
        public const int VFW_E_CANNOT_CONNECT = unchecked((int)0x80040217);
        public const int VFW_E_NOT_STOPPED = unchecked((int)0x80040224);
    }

    /// <summary>The stand-in's devices and compressors, by filter category.</summary>
    public static class DeviceCatalog
    {
        public const string CaptureDevicesVariable = "DSHOWNET_CAPTURE_DEVICES";

        private const int RGB = 0, YUY2 = 0x32595559, MJPG = 0x47504A4D;

        private static readonly DeviceMoniker[] s_Monikers =
        {
            new DeviceMoniker(FilterCategory.VideoInputDevice, "Stand-in TV Capture", "@device:pnp:standin\\tvcapture",
                () => new TVCaptureFilter("Stand-in TV Capture", new VideoFormat(320, 240, 24, RGB), new VideoFormat(640, 480, 24, RGB), new VideoFormat(720, 576, 16, YUY2))),
            new DeviceMoniker(FilterCategory.VideoInputDevice, "Stand-in Camera", "@device:pnp:standin\\camera",
                () => new VideoCaptureFilter("Stand-in Camera", new VideoFormat(1280, 720, 24, MJPG), new VideoFormat(640, 480, 24, RGB), new VideoFormat(320, 240, 32, RGB))),
            new DeviceMoniker(FilterCategory.AudioInputDevice, "Stand-in Sound Card", "@device:cm:standin\\soundcard",
                () => new AudioCaptureFilter("Stand-in Sound Card", "Microphone", "Line In", "CD Audio")),
            new DeviceMoniker(FilterCategory.AudioInputDevice, "Stand-in USB Microphone", "@device:cm:standin\\usbmic",
                () => new AudioCaptureFilter("Stand-in USB Microphone", "Microphone")),
            new DeviceMoniker(FilterCategory.VideoCompressorCategory, "Stand-in MJPEG Compressor", "@device:cm:standin\\mjpeg",
                () => new Compressor("Stand-in MJPEG Compressor", MediaType.Video)),
            new DeviceMoniker(FilterCategory.VideoCompressorCategory, "Stand-in WMV DMO", "@device:dmo:standin\\wmv",
                () => new Compressor("Stand-in WMV DMO", MediaType.Video)),
            new DeviceMoniker(FilterCategory.AudioCompressorCategory, "Stand-in IMA ADPCM", "@device:cm:standin\\imaadpcm",
                () => new Compressor("Stand-in IMA ADPCM", MediaType.Audio)),
            new DeviceMoniker(FilterCategory.AudioCompressorCategory, "Stand-in WMA DMO", "@device:dmo:standin\\wma",
                () => new Compressor("Stand-in WMA DMO", MediaType.Audio))
        };

        public static DeviceMoniker[] Of(Guid category)
        {
            bool noCapture = Environment.GetEnvironmentVariable(CaptureDevicesVariable) == "none";
            if (noCapture && (category == FilterCategory.VideoInputDevice || category == FilterCategory.AudioInputDevice))
                return new DeviceMoniker[0];
            return Array.FindAll(s_Monikers, m => m.Category == category);
        }

        public static DeviceMoniker Find(string displayName)
        {
            return Array.Find(s_Monikers, m => m.DisplayName == displayName);
        }
    }

    /// <summary>Names one device of the catalog and creates its filter.</summary>
    public class DeviceMoniker : IMoniker
    {
        internal readonly Guid Category;
        internal readonly string FriendlyName;
        internal readonly string DisplayName;
        private readonly Func<Filter> m_Create;

        internal DeviceMoniker(Guid category, string friendlyName, string displayName, Func<Filter> create)
        {
            Category = category;
            FriendlyName = friendlyName;
            DisplayName = displayName;
            m_Create = create;
        }

        internal Filter CreateFilter()
        {
            return m_Create();
        }

        public void GetDisplayName(IBindCtx pbc, IMoniker pmkToLeft, out string ppszDisplayName)
        {
            ppszDisplayName = DisplayName;
        }

        public void BindToStorage(IBindCtx pbc, IMoniker pmkToLeft, ref Guid riid, out object ppvObj)
        {
            if (riid != typeof(IPropertyBag).GUID)
                throw new COMException("No such storage", HResult.E_NOINTERFACE);
            ppvObj = new PropertyBag(FriendlyName);
        }

        // Not called by AsfStream.
        public void BindToObject(IBindCtx pbc, IMoniker pmkToLeft, ref Guid riidResult, out object ppvResult) { throw new NotSupportedException(); }
        public void GetClassID(out Guid pClassID) { throw new NotSupportedException(); }
        public int IsDirty() { throw new NotSupportedException(); }
        public void Load(IStream pStm) { throw new NotSupportedException(); }
        public void Save(IStream pStm, bool fClearDirty) { throw new NotSupportedException(); }
        public void GetSizeMax(out long pcbSize) { throw new NotSupportedException(); }
        public void Reduce(IBindCtx pbc, int dwReduceHowFar, ref IMoniker ppmkToLeft, out IMoniker ppmkReduced) { throw new NotSupportedException(); }
        public void ComposeWith(IMoniker pmkRight, bool fOnlyIfNotGeneric, out IMoniker ppmkComposite) { throw new NotSupportedException(); }
        public void Enum(bool fForward, out IEnumMoniker ppenumMoniker) { throw new NotSupportedException(); }
        public int IsEqual(IMoniker pmkOtherMoniker) { throw new NotSupportedException(); }
        public void Hash(out int pdwHash) { throw new NotSupportedException(); }
        public int IsRunning(IBindCtx pbc, IMoniker pmkToLeft, IMoniker pmkNewlyRunning) { throw new NotSupportedException(); }
        public void GetTimeOfLastChange(IBindCtx pbc, IMoniker pmkToLeft, out FILETIME pFileTime) { throw new NotSupportedException(); }
        public void Inverse(out IMoniker ppmk) { throw new NotSupportedException(); }
        public void CommonPrefixWith(IMoniker pmkOther, out IMoniker ppmkPrefix) { throw new NotSupportedException(); }
        public void RelativePathTo(IMoniker pmkOther, out IMoniker ppmkRelPath) { throw new NotSupportedException(); }
        public void ParseDisplayName(IBindCtx pbc, IMoniker pmkToLeft, string pszDisplayName, out int pchEaten, out IMoniker ppmkOut) { throw new NotSupportedException(); }
        public int IsSystemMoniker(out int pdwMksys) { throw new NotSupportedException(); }
    }

    internal class PropertyBag : IPropertyBag
    {
        private readonly string m_FriendlyName;

        public PropertyBag(string friendlyName)
        {
            m_FriendlyName = friendlyName;
        }

        public int Read(string pszPropName, ref object pVar, IntPtr pErrorLog)
        {
            if (pszPropName != "FriendlyName")
                return HResult.E_INVALIDARG;
            pVar = m_FriendlyName;
            return HResult.S_OK;
        }
    }

    internal class MonikerEnum : IEnumMoniker
    {
        private readonly IMoniker[] m_Monikers;
        private int m_Next;

        public MonikerEnum(IMoniker[] monikers)
        {
            m_Monikers = monikers;
        }

        public int Next(int celt, IMoniker[] rgelt, IntPtr pceltFetched)
        {
            int fetched = 0;
            while (fetched < celt && m_Next < m_Monikers.Length)
                rgelt[fetched++] = m_Monikers[m_Next++];
            if (pceltFetched != IntPtr.Zero)
                Marshal.WriteInt32(pceltFetched, fetched);
            return fetched == celt ? HResult.S_OK : HResult.S_FALSE;
        }

        public int Skip(int celt)
        {
            m_Next = Math.Min(m_Monikers.Length, m_Next + celt);
            return HResult.S_OK;
        }

        public void Reset()
        {
            m_Next = 0;
        }

        public void Clone(out IEnumMoniker ppenum)
        {
            ppenum = new MonikerEnum(m_Monikers) { m_Next = m_Next };
        }
    }

    /// <summary>The system device enumerator (CLSID_SystemDeviceEnum).</summary>
    public class SystemDeviceEnum : ICreateDevEnum
    {
        public int CreateClassEnumerator(ref Guid pType, ref IEnumMoniker ppEnumMoniker, int dwFlags)
        {
            DeviceMoniker[] monikers = DeviceCatalog.Of(pType);
            ppEnumMoniker = monikers.Length == 0 ? null : new MonikerEnum(monikers);
            return monikers.Length == 0 ? HResult.S_FALSE : HResult.S_OK;
        }
    }

    /// <summary>A pin: its direction, category, media type and the pin it is connected to.</summary>
    public class Pin : IPin, ISpecifyPropertyPages
    {
        internal readonly Filter Filter;
        internal readonly PinDirection Direction;
        internal readonly Guid Category;
        internal readonly Guid Major;
        internal Pin Peer;

        internal Pin(Filter filter, string name, PinDirection direction, Guid category, Guid major)
        {
            Filter = filter;
            Name = name;
            Direction = direction;
            Category = category;
            Major = major;
        }

        public string Name { get; private set; }

        public bool IsConnected
        {
            get { return Peer != null; }
        }

        public int QueryPinInfo(ref PinInfo pInfo)
        {
            pInfo.filter = Filter;
            pInfo.dir = Direction;
            pInfo.name = Name;
            return HResult.S_OK;
        }

        public int QueryDirection(ref PinDirection pPinDir)
        {
            pPinDir = Direction;
            return HResult.S_OK;
        }

        public int GetPages(ref DsCAUUID pPages)
        {
            pPages.cElems = 0;
            pPages.pElems = IntPtr.Zero;
            return HResult.S_OK;
        }

        internal void Disconnect()
        {
            if (Peer != null)
                Peer.Peer = null;
            Peer = null;
        }
    }

    internal class PinEnum : IEnumPins
    {
        private readonly Pin[] m_Pins;
        private int m_Next;

        public PinEnum(Pin[] pins)
        {
            m_Pins = pins;
        }

        public int Next(int cPins, IntPtr[] ppPins, ref int pcFetched)
        {
            int fetched = 0;
            while (fetched < cPins && m_Next < m_Pins.Length)
                ppPins[fetched++] = Marshal.GetIUnknownForObject(m_Pins[m_Next++]);
            pcFetched = fetched;
            return fetched == cPins ? HResult.S_OK : HResult.S_FALSE;
        }

        public int Reset()
        {
            m_Next = 0;
            return HResult.S_OK;
        }
    }

    /// <summary>A filter: its pins, its run state and the filters upstream of it.</summary>
    public abstract class Filter : IBaseFilter, ISpecifyPropertyPages
    {
        internal readonly List<Pin> Pins = new List<Pin>();
        internal readonly List<Filter> Upstream = new List<Filter>();
        internal FilterGraph Graph;

        protected Filter(string name)
        {
            Name = name;
        }

        public string Name { get; private set; }

        public bool IsRunning { get; private set; }

        public virtual int Stop()
        {
            IsRunning = false;
            return HResult.S_OK;
        }

        public virtual int Pause()
        {
            IsRunning = false;
            return HResult.S_OK;
        }

        public virtual int Run(long tStart)
        {
            IsRunning = true;
            return HResult.S_OK;
        }

        public int EnumPins(ref IEnumPins ppEnum)
        {
            ppEnum = new PinEnum(Pins.ToArray());
            return HResult.S_OK;
        }

        public int GetPages(ref DsCAUUID pPages)
        {
            pPages.cElems = 0;
            pPages.pElems = IntPtr.Zero;
            return HResult.S_OK;
        }

        protected Pin AddPin(Pin pin)
        {
            Pins.Add(pin);
            return pin;
        }

        /// <summary>The first free output pin of the category and media type (null stands for any).</summary>
        internal virtual Pin FreeOutput(DsGuid category, DsGuid type)
        {
            return Pins.Find(p => p.Direction == PinDirection.Output && p.Peer == null && DsGuid.Fits(category, p.Category) && DsGuid.Fits(type, p.Major));
        }

        /// <summary>The first free input pin that takes the media type.</summary>
        internal virtual Pin FreeInput(Guid major)
        {
            return Pins.Find(p => p.Direction == PinDirection.Input && p.Peer == null && p.Major == major);
        }
    }

    /// <summary>The filter graph (CLSID_FilterGraph) with its media control and video window.</summary>
    public class FilterGraph : IFilterGraph2, IMediaControl, IVideoWindow
    {
        internal readonly List<Filter> Filters = new List<Filter>();
        private string m_Caption = "ActiveMovie Window";
        private int m_Style = (int)WindowStyle.Caption;
        private int m_Left, m_Top, m_Width = 240, m_Height = 180;
        private IntPtr m_Owner;

        public bool IsRunning { get; private set; }
        public bool IsVisible { get; private set; }

        public int AddFilter(IBaseFilter pFilter, string pName)
        {
            Filter filter = pFilter as Filter;
            if (filter == null)
                return HResult.E_POINTER;
            if (!Filters.Contains(filter))
                Filters.Add(filter);
            filter.Graph = this;
            return HResult.S_OK;
        }

        public int RemoveFilter(IBaseFilter pFilter)
        {
            Filter filter = pFilter as Filter;
            if (filter == null || !Filters.Remove(filter))
                return HResult.VFW_E_NOT_FOUND;
            filter.Stop();
            filter.Pins.ForEach(p => p.Disconnect());
            filter.Graph = null;
            return HResult.S_OK;
        }

        public int Run()
        {
            foreach (Filter filter in Filters)
            {
                int hr = filter.Run(0);
                if (hr < 0)
                    return hr;
            }
            IsRunning = true;
            return HResult.S_OK;
        }

        public int Stop()
        {
            Filters.ForEach(f => f.Stop());
            IsRunning = false;
            return HResult.S_OK;
        }

        public int put_Caption(string caption) { m_Caption = caption; return HResult.S_OK; }
        public int get_Caption(out string caption) { caption = m_Caption; return HResult.S_OK; }
        public int put_WindowStyle(int windowStyle) { m_Style = windowStyle; return HResult.S_OK; }
        public int get_WindowStyle(out int windowStyle) { windowStyle = m_Style; return HResult.S_OK; }
        public int put_Visible(int visible) { IsVisible = visible != 0; return HResult.S_OK; }
        public int put_Left(int left) { m_Left = left; return HResult.S_OK; }
        public int get_Left(out int left) { left = m_Left; return HResult.S_OK; }
        public int put_Width(int width) { m_Width = width; return HResult.S_OK; }
        public int get_Width(out int width) { width = m_Width; return HResult.S_OK; }
        public int put_Top(int top) { m_Top = top; return HResult.S_OK; }
        public int get_Top(out int top) { top = m_Top; return HResult.S_OK; }
        public int put_Height(int height) { m_Height = height; return HResult.S_OK; }
        public int get_Height(out int height) { height = m_Height; return HResult.S_OK; }
        public int put_Owner(IntPtr owner) { m_Owner = owner; return HResult.S_OK; }
        public int get_Owner(out IntPtr owner) { owner = m_Owner; return HResult.S_OK; }
        public int SetWindowForeground(int focus) { return IsVisible ? HResult.S_OK : HResult.S_FALSE; }
    }

    /// <summary>The capture graph builder (CLSID_CaptureGraphBuilder2): connects the filters of one graph.</summary>
    public class CaptureGraphBuilder : ICaptureGraphBuilder2
    {
        private FilterGraph m_Graph;

        public int SetFiltergraph(IGraphBuilder pfg)
        {
            m_Graph = pfg as FilterGraph;
            return m_Graph == null ? HResult.E_POINTER : HResult.S_OK;
        }

        public int SetOutputFileName(ref Guid pType, string lpstrFile, ref IBaseFilter ppbf, out IFileSinkFilter ppSink)
        {
            ppSink = null;
            if (m_Graph == null)
                return HResult.E_UNEXPECTED;
            if (pType == MediaSubType.Asf)
            {
                AsfWriter writer = new AsfWriter(lpstrFile);
                m_Graph.AddFilter(writer, "WM ASF Writer");
                ppbf = writer;
                ppSink = writer;
                return HResult.S_OK;
            }
            if (pType == MediaSubType.Avi)
            {
                AviMux mux = new AviMux();
                FileWriter file = new FileWriter(lpstrFile);
                m_Graph.AddFilter(mux, "AVI Mux");
                m_Graph.AddFilter(file, "File Writer");
                Connect(mux.FreeOutput(null, null), file);
                ppbf = mux;
                ppSink = file;
                return HResult.S_OK;
            }
            return HResult.E_INVALIDARG;
        }

        public int FindInterface(DsGuid pCategory, DsGuid pType, IBaseFilter pbf, ref Guid riid, out object ppint)
        {
            ppint = null;
            Filter filter = pbf as Filter;
            if (filter == null)
                return HResult.E_POINTER;
            // Searches the filter's matching output pins and the filter, then everything upstream.
            List<object> candidates = new List<object>();
            if (pCategory == null || pCategory.Value != FindDirection.UpstreamOnly)
            {
                candidates.AddRange(filter.Pins.FindAll(p => p.Direction == PinDirection.Output && DsGuid.Fits(pCategory, p.Category) && DsGuid.Fits(pType, p.Major)).ToArray());
                candidates.Add(filter);
            }
            for (List<Filter> level = filter.Upstream; level.Count > 0; level = level.SelectMany(f => f.Upstream).ToList())
                candidates.AddRange(level.ToArray());
            Guid iid = riid;
            ppint = candidates.Find(c => DsCom.Implements(c, iid));
            return ppint == null ? HResult.E_NOINTERFACE : HResult.S_OK;
        }

        public int RenderStream(DsGuid pCategory, DsGuid pType, IBaseFilter pSource, IBaseFilter pfCompressor, IBaseFilter pfRenderer)
        {
            Filter source = pSource as Filter;
            Filter compressor = pfCompressor as Filter;
            Filter renderer = pfRenderer as Filter;
            if (m_Graph == null || source == null || source.Graph != m_Graph || (compressor != null && compressor.Graph != m_Graph) || (renderer != null && renderer.Graph != m_Graph))
                return HResult.E_INVALIDARG;
            Pin output = source.FreeOutput(pCategory, pType);
            if (output == null)
                return HResult.E_FAIL;
            if (compressor != null)
            {
                int hr = Connect(output, compressor);
                if (hr < 0)
                    return hr;
                output = compressor.FreeOutput(null, null);
            }
            if (renderer == null)
            {
                // With no renderer given, the stream goes to a new default renderer for its type.
                if (output.Major == MediaType.Video)
                    renderer = new VideoRenderer();
                else if (output.Major == MediaType.Audio)
                    renderer = new AudioRenderer();
                else
                    return HResult.VFW_E_CANNOT_CONNECT;
                m_Graph.AddFilter(renderer, renderer.Name);
            }
            return Connect(output, renderer);
        }

        private static int Connect(Pin output, Filter to)
        {
            Pin input = to.FreeInput(output.Major);
            if (input == null)
                return HResult.VFW_E_CANNOT_CONNECT;
            output.Peer = input;
            input.Peer = output;
            return HResult.S_OK;
        }
    }

    /// <summary>One format a capture pin offers.</summary>
    public class VideoFormat
    {
        public VideoFormat(int width, int height, short bitCount, int compression)
        {
            Width = width;
            Height = height;
            BitCount = bitCount;
            Compression = compression;
        }

        public int Width { get; private set; }
        public int Height { get; private set; }
        public short BitCount { get; private set; }
        public int Compression { get; private set; }

        public override string ToString()
        {
            return Width + "x" + Height + " " + BitCount + " bit" + (Compression == 0 ? " RGB" : "");
        }
    }

    /// <summary>The capture pin of a video device, whose stream configuration picks one of its formats.</summary>
    public class VideoCapturePin : Pin, IAMStreamConfig
    {
        private readonly VideoFormat[] m_Formats;

        internal VideoCapturePin(Filter filter, VideoFormat[] formats)
            : base(filter, "Capture", PinDirection.Output, PinCategory.Capture, MediaType.Video)
        {
            m_Formats = formats;
            Format = formats[0];
        }

        public VideoFormat Format { get; private set; }

        public int GetNumberOfCapabilities(out int piCount, out int piSize)
        {
            piCount = m_Formats.Length;
            piSize = Marshal.SizeOf(typeof(VideoStreamConfigCaps));
            return HResult.S_OK;
        }

        public int GetStreamCaps(int iIndex, out AMMediaType ppmt, IntPtr pSCC)
        {
            ppmt = null;
            if (iIndex < 0 || iIndex >= m_Formats.Length)
                return HResult.E_INVALIDARG;
            VideoFormat format = m_Formats[iIndex];
            VideoInfoHeader header = new VideoInfoHeader();
            header.BmiHeader.Width = format.Width;
            header.BmiHeader.Height = format.Height;
            header.BmiHeader.BitCount = format.BitCount;
            header.BmiHeader.Compression = format.Compression;
            ppmt = new AMMediaType { majorType = MediaType.Video, formatPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(header)) };
            Marshal.StructureToPtr(header, ppmt.formatPtr, false);
            Marshal.StructureToPtr(new VideoStreamConfigCaps { MaxOutputSize = new System.Drawing.Size(format.Width, format.Height) }, pSCC, false);
            return HResult.S_OK;
        }

        public int SetFormat(AMMediaType pmt)
        {
            if (pmt == null || pmt.formatPtr == IntPtr.Zero)
                return HResult.E_POINTER;
            VideoInfoHeader header = (VideoInfoHeader)Marshal.PtrToStructure(pmt.formatPtr, typeof(VideoInfoHeader));
            BitmapInfoHeader bmi = header.BmiHeader;
            VideoFormat format = Array.Find(m_Formats, f => f.Width == bmi.Width && f.Height == bmi.Height && f.BitCount == bmi.BitCount && f.Compression == bmi.Compression);
            if (pmt.majorType != MediaType.Video || format == null)
                return HResult.VFW_E_INVALIDMEDIATYPE;
            Format = format;
            return HResult.S_OK;
        }
    }

    /// <summary>A video capture device with a capture and a preview pin.</summary>
    public class VideoCaptureFilter : Filter
    {
        public VideoCaptureFilter(string name, params VideoFormat[] formats)
            : base(name)
        {
            AddPin(new VideoCapturePin(this, formats));
            AddPin(new Pin(this, "Preview", PinDirection.Output, PinCategory.Preview, MediaType.Video));
        }
    }

    /// <summary>A TV capture card: its analog decoder, with a crossbar and a tuner upstream.</summary>
    public class TVCaptureFilter : VideoCaptureFilter, IAMAnalogVideoDecoder
    {
        private const long NTSC_M = 0x1, PAL_B = 0x10, PAL_D = 0x20, PAL_I = 0x100, SECAM_L = 0x40000;
        private const long Available = NTSC_M | PAL_B | PAL_D | PAL_I | SECAM_L;

        public TVCaptureFilter(string name, params VideoFormat[] formats)
            : base(name, formats)
        {
            TVFormat = PAL_B;
            Crossbar crossbar = new Crossbar(
                new[] { PhysicalConnectorType.Video_Tuner, PhysicalConnectorType.Video_Composite, PhysicalConnectorType.Video_SVideo, PhysicalConnectorType.Audio_Tuner, PhysicalConnectorType.Audio_Line },
                new[] { PhysicalConnectorType.Video_VideoDecoder, PhysicalConnectorType.Audio_AudioDecoder });
            crossbar.Upstream.Add(new TVTuner());
            Upstream.Add(crossbar);
        }

        public long TVFormat { get; set; }

        public int get_AvailableTVFormats(ref long lAnalogVideoStandard)
        {
            lAnalogVideoStandard = Available;
            return HResult.S_OK;
        }

        public int put_TVFormat(long lAnalogVideoStandard)
        {
            // One standard at a time, and one that the decoder has.
            if (lAnalogVideoStandard == 0 || (lAnalogVideoStandard & (lAnalogVideoStandard - 1)) != 0 || (lAnalogVideoStandard & Available) == 0)
                return HResult.E_INVALIDARG;
            TVFormat = lAnalogVideoStandard;
            return HResult.S_OK;
        }

        public int get_TVFormat(ref long plAnalogVideoStandard)
        {
            plAnalogVideoStandard = TVFormat;
            return HResult.S_OK;
        }
    }

    /// <summary>A crossbar: routes each output to one input of its own kind (video or audio).</summary>
    public class Crossbar : Filter, IAMCrossbar
    {
        private readonly PhysicalConnectorType[] m_Inputs;
        private readonly PhysicalConnectorType[] m_Outputs;
        private readonly int[] m_RoutedTo;

        public Crossbar(PhysicalConnectorType[] inputs, PhysicalConnectorType[] outputs)
            : base("Crossbar")
        {
            m_Inputs = inputs;
            m_Outputs = outputs;
            // Each output starts on the first input of its kind.
            m_RoutedTo = outputs.Select(o => Array.FindIndex(inputs, i => IsVideo(i) == IsVideo(o))).ToArray();
        }

        private static bool IsVideo(PhysicalConnectorType type)
        {
            return type < PhysicalConnectorType.Audio_Tuner;
        }

        public int get_PinCounts(ref int outputPinCount, ref int inputPinCount)
        {
            outputPinCount = m_Outputs.Length;
            inputPinCount = m_Inputs.Length;
            return HResult.S_OK;
        }

        public int CanRoute(int outputPinIndex, int inputPinIndex)
        {
            if (outputPinIndex < 0 || outputPinIndex >= m_Outputs.Length || inputPinIndex < 0 || inputPinIndex >= m_Inputs.Length)
                return HResult.E_INVALIDARG;
            return IsVideo(m_Outputs[outputPinIndex]) == IsVideo(m_Inputs[inputPinIndex]) ? HResult.S_OK : HResult.S_FALSE;
        }

        public int Route(int outputPinIndex, int inputPinIndex)
        {
            if (CanRoute(outputPinIndex, inputPinIndex) != HResult.S_OK)
                return HResult.E_INVALIDARG;
            m_RoutedTo[outputPinIndex] = inputPinIndex;
            return HResult.S_OK;
        }

        public int get_IsRoutedTo(int outputPinIndex, ref int inputPinIndex)
        {
            if (outputPinIndex < 0 || outputPinIndex >= m_Outputs.Length)
                return HResult.E_INVALIDARG;
            inputPinIndex = m_RoutedTo[outputPinIndex];
            return HResult.S_OK;
        }

        public int get_CrossbarPinInfo(bool isInputPin, int pinIndex, ref int pinIndexRelated, ref PhysicalConnectorType physicalType)
        {
            PhysicalConnectorType[] pins = isInputPin ? m_Inputs : m_Outputs;
            if (pinIndex < 0 || pinIndex >= pins.Length)
                return HResult.E_INVALIDARG;
            physicalType = pins[pinIndex];
            pinIndexRelated = -1;
            return HResult.S_OK;
        }
    }

    /// <summary>A TV tuner: country, channel and input type.</summary>
    public class TVTuner : Filter, IAMTVTuner
    {
        public TVTuner()
            : base("TV Tuner")
        {
            CountryCode = 1;
            Channel = 4;
            InputType = TunerInputType.Cable;
        }

        public int CountryCode { get; set; }
        public int Channel { get; set; }
        public TunerInputType InputType { get; set; }

        public int put_Channel(int lChannel, AMTunerSubChannel lVideoSubChannel, AMTunerSubChannel lAudioSubChannel)
        {
            if (lChannel < 0)
                return HResult.E_INVALIDARG;
            Channel = lChannel;
            return HResult.S_OK;
        }

        public int get_Channel(ref int plChannel, ref int plVideoSubChannel, ref int plAudioSubChannel)
        {
            plChannel = Channel;
            plVideoSubChannel = plAudioSubChannel = (int)AMTunerSubChannel.Default;
            return HResult.S_OK;
        }

        public int put_CountryCode(int lCountryCode)
        {
            if (lCountryCode < 0)
                return HResult.E_INVALIDARG;
            CountryCode = lCountryCode;
            return HResult.S_OK;
        }

        public int get_CountryCode(ref int plCountryCode)
        {
            plCountryCode = CountryCode;
            return HResult.S_OK;
        }

        public int put_InputType(int lIndex, TunerInputType inputType)
        {
            if (lIndex != 0 || !Enum.IsDefined(typeof(TunerInputType), inputType))
                return HResult.E_INVALIDARG;
            InputType = inputType;
            return HResult.S_OK;
        }

        public int get_InputType(int lIndex, ref TunerInputType pInputType)
        {
            if (lIndex != 0)
                return HResult.E_INVALIDARG;
            pInputType = InputType;
            return HResult.S_OK;
        }
    }

    /// <summary>An input of an audio device's mixer; enabling one selects it as the recording source.</summary>
    public class MixerPin : Pin, IAMAudioInputMixer
    {
        internal MixerPin(Filter filter, string name)
            : base(filter, name, PinDirection.Input, Guid.Empty, MediaType.Audio)
        {
        }

        public bool Enabled { get; set; }

        public int put_Enable(bool fEnable)
        {
            if (fEnable)
                Filter.Pins.OfType<MixerPin>().ToList().ForEach(p => p.Enabled = false);
            Enabled = fEnable;
            return HResult.S_OK;
        }

        public int get_Enable(ref bool pfEnable)
        {
            pfEnable = Enabled;
            return HResult.S_OK;
        }
    }

    /// <summary>An audio capture device: a capture pin and its mixer inputs, the first one enabled.</summary>
    public class AudioCaptureFilter : Filter, IAMAudioInputMixer
    {
        public AudioCaptureFilter(string name, params string[] inputs)
            : base(name)
        {
            AddPin(new Pin(this, "Capture", PinDirection.Output, PinCategory.Capture, MediaType.Audio));
            foreach (string input in inputs)
                AddPin(new MixerPin(this, input));
            ((MixerPin)Pins[1]).Enabled = true;
            Enabled = true;
        }

        public bool Enabled { get; set; }

        public int put_Enable(bool fEnable)
        {
            Enabled = fEnable;
            return HResult.S_OK;
        }

        public int get_Enable(ref bool pfEnable)
        {
            pfEnable = Enabled;
            return HResult.S_OK;
        }

        /// <summary>The mixer inputs are no pins to connect to.</summary>
        internal override Pin FreeInput(Guid major)
        {
            return null;
        }
    }

    /// <summary>A file output: the file exists once the filter runs.</summary>
    public abstract class FileSink : Filter, IFileSinkFilter
    {
        protected FileSink(string name, string fileName)
            : base(name)
        {
            FileName = fileName;
        }

        public string FileName { get; private set; }

        public override int Run(long tStart)
        {
            File.Open(FileName, FileMode.OpenOrCreate).Close();
            return base.Run(tStart);
        }
    }

    /// <summary>The WM ASF writer: a video and an audio input, a profile, and the writer's sinks.</summary>
    public class AsfWriter : FileSink, IConfigAsfWriter, WindowsMediaLib.IServiceProvider
    {
        private readonly WMWriterAdvanced m_Advanced = new WMWriterAdvanced();

        public AsfWriter(string fileName)
            : base("WM ASF Writer", fileName)
        {
            AddPin(new Pin(this, "Video Input 01", PinDirection.Input, Guid.Empty, MediaType.Video));
            AddPin(new Pin(this, "Audio Input 01", PinDirection.Input, Guid.Empty, MediaType.Audio));
        }

        public Guid Profile { get; private set; }

        public int ConfigureFilterUsingProfileGuid(Guid guidProfile)
        {
            if (Graph != null && Graph.IsRunning)
                return HResult.VFW_E_NOT_STOPPED;
            Profile = guidProfile;
            return HResult.S_OK;
        }

        public int QueryService(Guid guidService, Guid riid, out object ppvObject)
        {
            ppvObject = DsCom.Implements(m_Advanced, riid) ? m_Advanced : null;
            return ppvObject == null ? HResult.E_NOINTERFACE : HResult.S_OK;
        }
    }

    /// <summary>The AVI multiplexer: takes any number of streams, writes one to the file writer.</summary>
    public class AviMux : Filter
    {
        public AviMux()
            : base("AVI Mux")
        {
            AddPin(new Pin(this, "AVI Out", PinDirection.Output, Guid.Empty, MediaType.Stream));
        }

        internal override Pin FreeInput(Guid major)
        {
            return AddPin(new Pin(this, "Input " + Pins.Count, PinDirection.Input, Guid.Empty, major));
        }
    }

    public class FileWriter : FileSink
    {
        public FileWriter(string fileName)
            : base("File Writer", fileName)
        {
            AddPin(new Pin(this, "in", PinDirection.Input, Guid.Empty, MediaType.Stream));
        }
    }

    /// <summary>The infinite pin tee (CLSID_InfTee): one input, as many outputs of its type as are asked for.</summary>
    public class InfTee : Filter
    {
        public InfTee()
            : base("Infinite Pin Tee")
        {
            AddPin(new Pin(this, "Input", PinDirection.Input, Guid.Empty, Guid.Empty));
        }

        internal override Pin FreeInput(Guid major)
        {
            return Pins[0].Peer == null ? Pins[0] : null;
        }

        internal override Pin FreeOutput(DsGuid category, DsGuid type)
        {
            Pin input = Pins[0];
            if (input.Peer == null || !DsGuid.Fits(category, Guid.Empty) || !DsGuid.Fits(type, input.Peer.Major))
                return null;
            return base.FreeOutput(category, type) ?? AddPin(new Pin(this, "Output" + Pins.Count, PinDirection.Output, Guid.Empty, input.Peer.Major));
        }
    }

    public class Compressor : Filter
    {
        public Compressor(string name, Guid major)
            : base(name)
        {
            AddPin(new Pin(this, "Input", PinDirection.Input, Guid.Empty, major));
            AddPin(new Pin(this, "Output", PinDirection.Output, Guid.Empty, major));
        }
    }

    /// <summary>The default audio renderer (CLSID_AudioRender).</summary>
    public class AudioRenderer : Filter
    {
        public AudioRenderer()
            : base("Audio Renderer")
        {
            AddPin(new Pin(this, "Audio Input pin", PinDirection.Input, Guid.Empty, MediaType.Audio));
        }
    }

    public class VideoRenderer : Filter
    {
        public VideoRenderer()
            : base("Video Renderer")
        {
            AddPin(new Pin(this, "Input", PinDirection.Input, Guid.Empty, MediaType.Video));
        }
    }
}
