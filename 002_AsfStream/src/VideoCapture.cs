/*
 * Uses DirectShow and Windows Media interop to pick capture devices, connect a video and an audio
 * capture source to an ASF writer, and expose the tuner, crossbar, audio mixer and TV-format
 * controls of the built graph. Init lists the devices, checks the requested indexes and passes the
 * chosen devices and output file name to the abstract SetupGraph. The dialog methods refuse to run
 * until graphGenerated is true. The dialogs and properties query the shared filter fields
 * (capGraph, capFilter, audioCapFilter, asfWriter) on every access, so they read live device state
 * instead of cached values. Settings travel as a StreamConfigs value, written to and read back
 * from an XML file whose element names match between SaveSettings and LoadSettings.
 */
using System;
using System.Collections;
using System.Xml;
using System.Runtime.InteropServices;
using System.Text;
// Direct Show core
using DShowNET;
using DShowNET.Device;
// Windows Media
using WindowsMediaLib;
using IEnumMoniker = System.Runtime.InteropServices.ComTypes.IEnumMoniker;
using IMoniker = System.Runtime.InteropServices.ComTypes.IMoniker;

namespace AsfStream
{
	/// <summary>
	/// Base class for capturing video and audio into an ASF stream.
	/// </summary>
	public abstract class VideoCapture
	{
		#region Logic Private members

		protected DsDevice                cur_video_dev;
		/// <summary>
		/// Must be true before the dialog methods run. CurrentVideoProfile also checks it to decide
		/// whether a new profile goes to the writer at once.
		/// </summary>
		protected bool                    graphGenerated = false;
		protected IFilterGraph2           m_graphBuilder  = null;
		protected IMediaControl           m_mediaCtrl     = null;
		protected bool                    m_bRunning;
		/// <summary>
		/// ConfigAsf applies this profile to the ASF writer when it is created, and the
		/// CurrentVideoProfile setter replaces it.
		/// </summary>
		protected VideoProfile            currentVideoProfile = VideoProfiles.Web_High;

		#endregion

		#region Capture Graph Private members

		/// <summary>
		/// Video capture source filter. The tuner, crossbar, TV-format and video dialog members all
		/// query it through capGraph.
		/// </summary>
		protected IBaseFilter             capFilter       = null;
		/// <summary>
		/// Audio capture filter. The audio connector properties enumerate its mixer input pins.
		/// </summary>
		protected IBaseFilter             audioCapFilter  = null;
		/// <summary>
		/// ASF writer filter. SetVideoQuality and the CurrentVideoProfile setter reconfigure it
		/// with a profile GUID.
		/// </summary>
		protected IBaseFilter             asfWriter       = null;
		
		protected ICaptureGraphBuilder2   capGraph        = null;

		/// <summary>
		/// Device indexes in the DsDev enumeration order. Init records them only after SetupGraph
		/// succeeds, and SaveSettings and GetSettings report them.
		/// </summary>
		protected int                     VideoDevice     = 0;
		protected int                     AudioDevice     = 0;

		protected string                  m_tmpfile       = null;
		/// <summary>
		/// Target path for SaveSettings. While it is null, SaveSettings writes nothing.
		/// </summary>
		protected string                  m_settingsFile  = null;
		//control
		protected const int WS_CHILD        = 0x40000000; // attributes for video window
		protected const int WS_CLIPCHILDREN = 0x02000000;
		protected const int WS_CLIPSIBLINGS = 0x04000000;

		#endregion
			
		#region Guids

		/// <summary>
		/// COM interface and class identifiers for lookups by identifier. The device enumeration
		/// code below passes IID_ICreateDevEnum and IID_IPropertyBag.
		/// </summary>
		protected static Guid IID_IAMStreamConfig = new Guid(0xC6E13340, 0x30AC, 0x11d0, 0xA1, 0x8C, 0x00, 0xA0, 0xC9, 0x11, 0x89, 0x56);
		protected static Guid IID_IKsPropertySet  = new Guid(0x31efac30, 0x515c, 0x11d0, 0xa9, 0xaa, 0x00, 0xaa, 0x00, 0x61, 0xbe, 0x93);
		protected static Guid PROPSETID_TUNER     = new Guid(0x6a2e0605, 0x28e4, 0x11d0, 0xa1, 0x8c, 0x00, 0xa0, 0xc9, 0x11, 0x89, 0x56);

		protected static Guid CLSID_VideoRendererDefault  = new Guid(0x6BC1CFFA, 0x8FC1, 0x4261, 0xAC, 0x22, 0xCF, 0xB4, 0xCC, 0x38, 0xDB, 0x50);
		protected static Guid CLSID_AudioRender           = new Guid(0xE30629D1, 0x27E5, 0x11CE, 0x87, 0x5D, 0x00, 0x60, 0x8C, 0xB7, 0x80, 0x66);
		protected static Guid CLSID_SmartTee              = new Guid(0xCC58E280, 0x8AA1, 0x11D1, 0xB3, 0xF1, 0x00, 0xAA, 0x00, 0x37, 0x61, 0xC5);
		protected static Guid CLSID_TeeSink               = new Guid(0xF8388A40, 0xD5BB, 0x11D0, 0xBE, 0x5A, 0x00, 0x80, 0xC7, 0x06, 0x56, 0x8E);

		protected static Guid IID_IPropertyBag = new Guid(0x55272A00, 0x42CB, 0x11CE, 0x81, 0x35, 0x00, 0xAA, 0x00, 0x4B, 0xB8, 0x51);
		protected static Guid IID_ICreateDevEnum = new Guid(0x29840822, 0x5B84, 0x11D0, 0xBD, 0x3B, 0x00, 0xA0, 0xC9, 0x11, 0xCE, 0x86);
		protected static Guid IID_IDMOWrapperFilter = new Guid(0x52D6F586, 0x9F0F, 0x4824, 0x8F, 0xC8, 0xE3, 0x2C, 0xA0, 0x49, 0x30, 0xC2);

		protected static Guid CLSID_InfTee = new Guid(0xF8388A40, 0xD5BB, 0x11D0, 0xBE, 0x5A, 0x00, 0x80, 0xC7, 0x06, 0x56, 0x8E);
		#endregion

		#region Structures

		/// <summary>
		/// Codes for the compression field of a bitmap header. AutoConfigVideoInput accepts only
		/// formats whose code equals BI_RGB.
		/// </summary>
		protected class Compression
		{
			public static int BI_RGB         = 0x0000;
			public static int BI_RLE8        = 0x0001;
			public static int BI_RLE4        = 0x0002;
			public static int BI_BITFIELDS   = 0x0003;
			public static int BI_JPEG        = 0x0004;
			public static int BI_PNG         = 0x0005;
			public static int BI_CMYK        = 0x000b;
			public static int BI_CMYKRLE8    = 0x000c;
			public static int BI_CMYKRLE4    = 0x000d;
		}

		/// <summary>
		/// Property identifiers within the tuner property set named by PROPSETID_TUNER.
		/// </summary>
		protected class KSPROPERTY_TUNER
		{
			public static int KSPROPERTY_TUNER_CAPS              = 0x00000000;
			public static int KSPROPERTY_TUNER_MODE_CAPS         = 0x00000001;
			public static int KSPROPERTY_TUNER_MODE              = 0x00000002;
			public static int KSPROPERTY_TUNER_STANDARD          = 0x00000003;
			public static int KSPROPERTY_TUNER_FREQUENCY         = 0x00000004;
			public static int KSPROPERTY_TUNER_INPUT             = 0x00000005;
			public static int KSPROPERTY_TUNER_STATUS            = 0x00000006;
			public static int KSPROPERTY_TUNER_IF_MEDIUM         = 0x00000007;
		}
		#endregion

		#region Win32
		/// <summary>
		/// Pass-through to DsCom that opens a modal property-page frame for the given objects. The
		/// Show methods call it with one object, an offset of 30,30 and no owner window, and they
		/// ignore its result.
		/// </summary>
		protected static int OleCreatePropertyFrame(
			IntPtr hwndOwner,          //Parent window
			int x,                     // Horizontal position for dialog box
			int y,                     // Vertical position for dialog box
			string lpszCaption,        // Caption for dialog box
			int cObjects,              // Number of pointers in lplpUnk
			[In, MarshalAs(UnmanagedType.Interface)] ref object ppUnk,// Pointer to objects for whose property pages
			//the dialog box is to be displayed
			int cPages,                // Number of property pages to display
			IntPtr pPageClsID,         // Pointer to array of property page CLSIDs
			int lcid,                  // Locale identifier for the dialog box
			int dwReserved,            // Reserved
			IntPtr pvReserved          // Reserved
			)
		{
			return DsCom.OleCreatePropertyFrame(hwndOwner, x, y, lpszCaption, cObjects, ref ppUnk, cPages, pPageClsID, lcid, dwReserved, pvReserved);
		}

		/// <summary>
		/// Pass-through to DsCom's COM object creation. It returns a raw interface pointer, which
		/// getFiltersByCategory wraps as a managed interface.
		/// </summary>
		private static int CoCreateInstance(
			ref Guid clsid,                 // CLSID associated with the data and code
			IntPtr pUnkOuter,         // Pointer to whether object is or isn't part of an aggregate
			int dwClsContext,         // Context for running executable code
			ref Guid iid,                   // Reference to the identifier of the interface
			out IntPtr ptrIf        // Indirect reference to the interface identifier pointer that we want
			)
		{
			return DsCom.CoCreateInstance(ref clsid, pUnkOuter, dwClsContext, ref iid, out ptrIf);
		}
		#endregion
		public VideoCapture()
		{ }

		/// <summary>
		/// Subclasses supply this to build the filter graph for the chosen devices and output file.
		/// Init calls it and calls Dispose if it throws.
		/// </summary>
		protected abstract void SetupGraph(DsDevice video_dev, DsDevice audio_dev, string szFileName);
		protected abstract void DoAnet(IBaseFilter asfWriter);
		protected abstract void CloseInterfaces();

		public virtual void Close()
		{ }

		public virtual void Dispose()
		{ }
		/// <summary>
		/// Checks the arguments, resolves the device indexes against freshly enumerated device
		/// lists, then builds the graph through SetupGraph.
		/// </summary>
		public virtual void Init(int iVideoDeviceNum, int iAudioDeviceNum, string szFileName, int maxClients, int listenPort)
		{
			ArrayList videodevices = new ArrayList();
			ArrayList audiodevices = new ArrayList();

			// A null file name, or a call while graphGenerated is already true, is rejected before
			// any device is touched.
			if (szFileName == null)
				throw new Exception("Param szFileName cannot be null!");

			if (graphGenerated)
				throw new Exception("Allready initialized, error!");

			// Find the video capture devices
			DsDev.GetDevicesOfCat(FilterCategory.VideoInputDevice, ref videodevices);
			if (videodevices == null)
				throw new Exception("No video capture devices found!");
			// The index must be below the device count. With two devices, index 1 gives 2 > 2,
			// which is false, so it passes; index 2 gives 3 > 2 and throws.
			if (iVideoDeviceNum+1 > videodevices.Count)
				throw new Exception("No video capture devices found at that index!");

			// Find the audio capture devices
			DsDev.GetDevicesOfCat(FilterCategory.AudioInputDevice, ref audiodevices);
			if (audiodevices == null)
                throw new Exception("No video capture devices found!");
			// Same bound check as for video, applied to the audio list.
			if (iAudioDeviceNum+1 > audiodevices.Count)
				throw new Exception("No audio capture devices found at that index!");
			
			// Build the graph
			try
			{
				SetupGraph(videodevices[iVideoDeviceNum] as DsDevice, audiodevices[iAudioDeviceNum] as DsDevice, szFileName);
			}
			catch
			{
				// Dispose lets the subclass release whatever SetupGraph built before it failed.
				// The bare throw then rethrows the original exception with its stack trace.
				Dispose();
				throw;
			}
			// Remember the video device
			VideoDevice = iVideoDeviceNum;
			// The indexes are stored only after a successful build, so a failed Init keeps the
			// earlier values.
			AudioDevice = iAudioDeviceNum;
		}
		/// <summary>
		/// The base version starts nothing and reports false. Subclasses override it to run their
		/// graph.
		/// </summary>
		public virtual bool Start()
		{
			return false;
		}
		public virtual void Stop()
		{ }

		#region Capture devices UI methods
		
		/// <summary>
		/// Opens the property pages of the stream configuration on the video capture pin. Unlike
		/// the other dialog methods, its errors propagate without being rewrapped.
		/// </summary>
		public virtual void ShowVideoInputPin()
		{
			if(!graphGenerated)
				throw new Exception("Class not initalized yet!");
			
			ShowInputPin( capGraph, capFilter );
		}
		public virtual void ShowVideoInputCapture()
		{
			if(!graphGenerated)
				throw new Exception("Class not initalized yet!");

			try
			{
				// Failures from the COM lookup or the dialog are rethrown under a descriptive
				// message, with the original kept as InnerException.
				ShowInputCapture(capGraph, capFilter);
			}
			catch(Exception ex)
			{
                throw new Exception("Video Input Capture dialog not available!", ex);
			}
		}
		public virtual void ShowAudioInputCapture()
		{
			if(!graphGenerated)
				throw new Exception("Class not initalized yet!");

			try
			{
				ShowInputCapture(capGraph, audioCapFilter);
			}
			catch(Exception ex)
			{
                throw new Exception("Audio Input Capture dialog not available!", ex);
			}
		}
		public virtual void ShowTuner()
		{
			if(!graphGenerated)
				throw new Exception("Class not initalized yet!");
			
			try
			{
				ShowTuner(capGraph, capFilter );
			}
			catch(Exception ex)
			{
                throw new Exception("Tuner dialog not available!", ex);
			}
		}
		#endregion
		
		/// <summary>
		/// Applies the profile to the writer immediately but does not store it in
		/// currentVideoProfile. The CurrentVideoProfile setter does both.
		/// </summary>
		public virtual void SetVideoQuality(VideoProfile quality)
		{
			SetVideoQuality(asfWriter, quality);
		}

		/// <summary>
		/// Writes the device indexes plus the tuner, connector, TV-format and profile state as
		/// child elements of one StreamSettings element, in UTF-8 with indentation.
		/// </summary>
		public virtual void SaveSettings()
		{
			if(m_settingsFile==null)
				return;
			
			XmlTextWriter tr = new XmlTextWriter(m_settingsFile, Encoding.UTF8);
			tr.Formatting = Formatting.Indented;
			tr.WriteStartDocument();
			tr.WriteStartElement("StreamSettings");

			// Each value sits in its own try. A value that cannot be read, for example a null
			// connector whose Name access throws, drops only its own element, and the rest of the
			// file is still written.
			try
			{
				tr.WriteElementString("VideoDevice", VideoDevice.ToString());
			}
			catch(Exception){}
				
			try
			{
				tr.WriteElementString("AudioDevice", AudioDevice.ToString());
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("Channel", Channel.ToString());
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("CountryCode", CountryCode.ToString());
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("CurrentAudioInputConnector", CurrentAudioInputConnector.Name);
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("CurrentVideoInputConnector", CurrentVideoInputConnector.Name);
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("CurrentTVFormat", CurrentTVFormat.IntValue.ToString());
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("CurrentVideoProfile", CurrentVideoProfile.Name);
			}
			catch(Exception){}
			
			try
			{
				tr.WriteElementString("TunerType", ((int)TunerType).ToString());
			}
			catch(Exception){}

			tr.WriteEndElement();//StreamSettings
			tr.WriteEndDocument();
			
			// Close flushes and releases the file. The element names written above are the tag
			// names LoadSettings looks up.
			tr.Close();
		}

		/// <summary>
		/// Returns the same values as SaveSettings, taken from the live properties. Null connectors
		/// and a null profile become empty strings.
		/// </summary>
		public virtual StreamConfigs GetSettings()
		{
			// Every field of this struct local is assigned before it is returned, as the language
			// requires for a struct not created with new.
			StreamConfigs settings;
			settings.videodevice        = VideoDevice;
			settings.audiodevice        = AudioDevice;
			settings.channel            = Channel;
			settings.countrycode        = CountryCode;
			if(CurrentAudioInputConnector!=null)
				settings.currentaudioinputconnector = CurrentAudioInputConnector.Name;
			else
				settings.currentaudioinputconnector = "";
			if(CurrentVideoInputConnector!=null)
				settings.currentvideoinputconnector = CurrentVideoInputConnector.Name;
			else
				settings.currentvideoinputconnector = "";
			// Read without a null check. On a filter without an analog video decoder, GetTVFormat
			// gives a format built from 0.
			settings.currenttvformat    = CurrentTVFormat.IntValue;
			if(CurrentVideoProfile!=null)
				settings.currentvideoprofile = CurrentVideoProfile.Name;
			else
				settings.currentvideoprofile = "";
			settings.tunertype          = (int)TunerType;

			// Codec and window position are not tracked by this class and are always reported as
			// -1.
			settings.videocodec = -1;
			settings.audiocodec = -1;
			settings.window_x = -1;
			settings.window_y = -1;
			return settings;
		}

		/// <summary>
		/// Starts from defaults (devices 0, channel 1, country code 1, TV format 0, empty names,
		/// tuner type 0) and overrides each value found in the file.
		/// </summary>
		protected virtual StreamConfigs LoadSettings(string file)
		{
			StreamConfigs settings;
			settings.videodevice = 0;
			settings.audiodevice = 0;
			settings.channel = 1;
			settings.countrycode = 1;
			settings.currentaudioinputconnector = "";
			settings.currentvideoinputconnector = "";
			settings.currenttvformat = 0;
			settings.currentvideoprofile = "";
			settings.tunertype = 0;
			XmlDocument doc = new XmlDocument();
			// With no resolver set, loading fetches no external entities or DTDs that the file
			// references.
			doc.XmlResolver = null;

			try
			{
				doc.Load(file);
			}
				
			catch
			{
				// A missing or malformed file yields the defaults rather than an exception.
				settings.videocodec = -1;
				settings.audiocodec = -1;
				settings.window_x = -1;
				settings.window_y = -1;
				return settings;
			}

			XmlNodeList videonodes = doc.GetElementsByTagName("VideoDevice");
			XmlNodeList audionodes = doc.GetElementsByTagName("AudioDevice");
			XmlNodeList channelnodes = doc.GetElementsByTagName("Channel");
			XmlNodeList countrycodenodes = doc.GetElementsByTagName("CountryCode");
			XmlNodeList currentaudioinputconnectornodes = doc.GetElementsByTagName("CurrentAudioInputConnector");
			XmlNodeList currentvideoinputconnectornodes = doc.GetElementsByTagName("CurrentVideoInputConnector");
			XmlNodeList currenttvformatnodes = doc.GetElementsByTagName("CurrentTVFormat");
			XmlNodeList currentvideoprofilenodes = doc.GetElementsByTagName("CurrentVideoProfile");
			XmlNodeList tunertypenodes = doc.GetElementsByTagName("TunerType");

			// Only the first element with each tag is read. A missing tag makes the indexer return
			// null, and a non-numeric value makes int.Parse throw; either way the default stays.
			// For example, <Channel>abc</Channel> leaves the channel at 1.
			try{ settings.videodevice = int.Parse(videonodes[0].InnerText); }catch(Exception){}
			try{ settings.audiodevice = int.Parse(audionodes[0].InnerText); }catch(Exception){}
			try{ settings.channel = int.Parse(channelnodes[0].InnerText); }catch(Exception){}
			try{ settings.countrycode = int.Parse(countrycodenodes[0].InnerText); }catch(Exception){}
			try{ settings.currentaudioinputconnector = currentaudioinputconnectornodes[0].InnerText; }catch(Exception){}
			try{ settings.currentvideoinputconnector = currentvideoinputconnectornodes[0].InnerText; }catch(Exception){}
			try{ settings.currenttvformat = int.Parse(currenttvformatnodes[0].InnerText); }catch(Exception){}
			try{ settings.currentvideoprofile = currentvideoprofilenodes[0].InnerText; }catch(Exception){}
			try{ settings.tunertype = int.Parse(tunertypenodes[0].InnerText); }catch(Exception){}

			// These four fields are not part of the file and are always -1.
			settings.videocodec = -1;
			settings.audiocodec = -1;
			settings.window_x = -1;
			settings.window_y = -1;
			
			return settings;
		}

		#region Utility methods
		/// <summary>
		/// Has the capture graph builder create an ASF mux for the output file, configures it with
		/// currentVideoProfile's GUID and returns the mux. The file sink interface obtained along
		/// the way is released in finally, whether configuration succeeds or throws.
		/// </summary>
		protected virtual IBaseFilter ConfigAsf(ICaptureGraphBuilder2 capGraph, string szFileName)
		{
			IBaseFilter             Mux = null;
			IFileSinkFilter asf_file_sink = null;

			// The output file name
			Guid subtype = DShowNET.MediaSubType.Asf;
			// With the ASF subtype, SetOutputFileName creates the writer filter, adds it to the
			// graph and returns it in Mux, together with its file sink. A failed HRESULT throws
			// before the try block.
			DsError.ThrowExceptionForHR( capGraph.SetOutputFileName(ref subtype, szFileName, ref Mux, out asf_file_sink) );

			//
			// Configure ASF Writer (necessary for the quality feature)
			//
			try
			{
				WindowsMediaLib.IConfigAsfWriter iwma  = Mux as WindowsMediaLib.IConfigAsfWriter;
				Guid vidtype = currentVideoProfile.Guid;
				DsError.ThrowExceptionForHR(iwma.ConfigureFilterUsingProfileGuid(vidtype));
			}
			finally
			{
				if(asf_file_sink != null)
				{
					DsCom.ReleaseComObject(asf_file_sink);
					asf_file_sink = null;
				}
			}
			return Mux;
		}
		/// <summary>
		/// The parameter named capGraph receives the ASF writer filter, as the public overload
		/// passes asfWriter. A failed HRESULT becomes an exception.
		/// </summary>
		protected virtual void SetVideoQuality(IBaseFilter capGraph, VideoProfile quality)
		{
			DsError.ThrowExceptionForHR((capGraph as WindowsMediaLib.IConfigAsfWriter).ConfigureFilterUsingProfileGuid(quality.Guid));
		}
		#endregion
		#region Configuration methods
		/// <summary>
		/// Picks the largest uncompressed capture format with more than 16 bits per pixel from the
		/// pin's capability list and sets it on the video capture pin. If no format qualifies, the
		/// pin format is left as it was.
		/// </summary>
		protected virtual void AutoConfigVideoInput(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			bool              bFoundSettings = false;
			DShowNET.VideoInfoHeader   v = new DShowNET.VideoInfoHeader(), vBest = new DShowNET.VideoInfoHeader();
			DShowNET.AMMediaType       mt, mtBest = null;
			VideoStreamConfigCaps c            = new VideoStreamConfigCaps();
			VideoStreamConfigCaps cBest        = new VideoStreamConfigCaps();
			IAMStreamConfig   videoStreamCfg   = null; // For SDK-supplied device
			Object oStreamConfig = null;
			int size = Marshal.SizeOf(c);
			// One unmanaged buffer, sized for the capabilities structure, is reused for every
			// GetStreamCaps call and freed at the end.
			IntPtr ptr = Marshal.AllocHGlobal(size);

			// Find our device output pin
			DsGuid category = (DsGuid)PinCategory.Capture;
			DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
			Guid iid = typeof(IAMStreamConfig).GUID;
			// Looks up IAMStreamConfig on the filter's capture-category video pin.
			capGraph.FindInterface(category, mediaType, filter, ref iid, out oStreamConfig);

			// Get the capabilities
			videoStreamCfg = (IAMStreamConfig) oStreamConfig;
			int iCount, iSize;
			videoStreamCfg.GetNumberOfCapabilities(out iCount, out iSize);

			// Look through all capabilities and keep the largest
			// uncompressed format with more than 16 bits per pixel.
			for (int i = iCount - 1 ; i >= 0 ; i--)
			{
				// Allocate the stream config capabilities.
				c            = new VideoStreamConfigCaps();
				v            = new DShowNET.VideoInfoHeader();
				Marshal.StructureToPtr(c, ptr, true);

				// Get the video stream and capabilities structure.
				videoStreamCfg.GetStreamCaps(i, out mt, ptr);

				// Copy configuration data to managed structures.
				Marshal.PtrToStructure(ptr, c);
				Marshal.PtrToStructure(mt.formatPtr, v);

				// A capability is considered only if nothing has been chosen yet or its maximum
				// output area beats the best so far. For example, 640x480 = 307200 replaces
				// 320x240 = 76800, but not the other way round.
				if(!bFoundSettings || 
					(cBest.MaxOutputSize.Height*cBest.MaxOutputSize.Width <
					c.MaxOutputSize.Height*c.MaxOutputSize.Width))
				{
					// Of those, only BI_RGB formats above 16 bits are taken. Every media type that
					// is not taken as the new best is freed on the spot.
					if(v.BmiHeader.Compression == Compression.BI_RGB &&
						v.BmiHeader.BitCount > 16) // Too slow for preview.
					{
						cBest = c;
						vBest = v;
						mtBest = mt;
						bFoundSettings = true;
					}
					else
					{
						DsUtils.FreeAMMediaType(mt);
					}
				}
				else
				{
					DsUtils.FreeAMMediaType(mt);
				}
			}

			if(bFoundSettings)
			{
				// The chosen header is written back into the media type's format block before
				// SetFormat hands the type to the pin.
				Marshal.StructureToPtr(vBest, mtBest.formatPtr, true);
				DsError.ThrowExceptionForHR(videoStreamCfg.SetFormat(mtBest));
			}
			DsCom.ReleaseComObject(videoStreamCfg);
			Marshal.FreeHGlobal(ptr);

		}
		protected virtual ArrayList VideoInputConfigs(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			DShowNET.VideoInfoHeader v = new DShowNET.VideoInfoHeader();
			DShowNET.AMMediaType ppmt;
			VideoStreamConfigCaps psc = new VideoStreamConfigCaps();
			IAMStreamConfig videoStreamCfg = null; // For SDK-supplied device
			Object oStreamConfig = null;
			int size = Marshal.SizeOf(psc);
			IntPtr ptr = Marshal.AllocHGlobal(size);

			// Find our device output pin
			DsGuid category = (DsGuid)PinCategory.Capture;
			DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
			Guid iid = typeof(IAMStreamConfig).GUID;
			capGraph.FindInterface(category, mediaType, filter, ref iid, out oStreamConfig);

			// Get the capabilities
			videoStreamCfg = (IAMStreamConfig) oStreamConfig;
			int iCount, iSize;
			videoStreamCfg.GetNumberOfCapabilities(out iCount, out iSize);

			// Look through all capabilities
			for (int i = iCount - 1 ; i >= 0 ; i--)
			{
				// Allocate the stream config capabilities.
				psc          = new VideoStreamConfigCaps();
				v            = new DShowNET.VideoInfoHeader();
				Marshal.StructureToPtr(psc, ptr, true);

				// Get the video stream and capabilities structure.
				videoStreamCfg.GetStreamCaps(i, out ppmt, ptr);

				// Copy configuration data to managed structures.
				Marshal.PtrToStructure(ptr, psc);
				Marshal.PtrToStructure(ppmt.formatPtr, v);
			}

			return null;
		}

		/// <summary>
		/// Shows the property pages of the IAMStreamConfig object found on the capture video pin.
		/// The object is cast to ISpecifyPropertyPages to get the page identifiers.
		/// </summary>
		protected virtual void ShowInputPin(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			object oStreamConfig = null;
			DsCAUUID pPages = new DsCAUUID();

			DsGuid category = (DsGuid)PinCategory.Capture;
			DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
			Guid iid = typeof(IAMStreamConfig).GUID;
			capGraph.FindInterface(category, mediaType, filter, ref iid, out oStreamConfig);
			((ISpecifyPropertyPages)oStreamConfig).GetPages(ref pPages);

			OleCreatePropertyFrame(
				(IntPtr)0,
				30, 30, null, // X, Y, caption
				1, // number of filters
				ref oStreamConfig, // the filters
				pPages.cElems, // number of property pages
				pPages.pElems, // array of property page clsid's
				0, 0, IntPtr.Zero);
		}
		/// <summary>
		/// Shows the property pages of the filter itself. Both the video and the audio capture
		/// filter use this.
		/// </summary>
		protected virtual void ShowInputCapture(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			object obj = filter;
			DsCAUUID pPages = new DsCAUUID();
			
			(obj as ISpecifyPropertyPages).GetPages(ref pPages);

			OleCreatePropertyFrame(
				(IntPtr)0,
				30, 30, null, // X, Y, caption
				1, // number of filters
				ref obj, // the filters
				pPages.cElems, // number of property pages
				pPages.pElems, // array of property page clsid's
				0, 0, IntPtr.Zero);
		}
		/// <summary>
		/// Works like ShowInputPin, but the pages come from the IAMTVTuner object found on the
		/// capture video pin.
		/// </summary>
		protected virtual void ShowTuner(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			object oStreamConfig = null;
			DsCAUUID pPages = new DsCAUUID();

			DsGuid category = (DsGuid)PinCategory.Capture;
			DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
			Guid iid = typeof(IAMTVTuner).GUID;
			capGraph.FindInterface(category, mediaType, filter, ref iid, out oStreamConfig);
			
			((ISpecifyPropertyPages)oStreamConfig).GetPages(ref pPages);

			OleCreatePropertyFrame(
				(IntPtr)0,
				30, 30, null, // X, Y, caption
				1, // number of filters
				ref oStreamConfig, // the filters
				pPages.cElems, // number of property pages
				pPages.pElems, // array of property page clsid's
				0, 0, IntPtr.Zero);
		}
		/// <summary>
		/// Reads the decoder's current TV format. A filter without IAMAnalogVideoDecoder leaves hr
		/// at 0, so no exception is raised and a format built from 0 is returned.
		/// </summary>
		protected virtual TVFormat GetTVFormat(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			int hr = 0;
			IAMAnalogVideoDecoder vdec = (filter as IAMAnalogVideoDecoder);
			long lVal = 0;

			if(vdec != null)
			{
				hr = vdec.get_TVFormat(ref lVal);
			}
			DsError.ThrowExceptionForHR(hr);
			return new TVFormat((int)lVal);
		}
		/// <summary>
		/// Sets the decoder's TV format. On a filter without IAMAnalogVideoDecoder, it does nothing
		/// and raises nothing.
		/// </summary>
		protected virtual void SetTVFormat(ICaptureGraphBuilder2 capGraph, IBaseFilter filter, TVFormat tvformat)
		{
			int hr = 0;
			IAMAnalogVideoDecoder vdec = (filter as IAMAnalogVideoDecoder);
			long lVal = tvformat.IntValue;
			if(vdec != null)
			{
				hr = vdec.put_TVFormat(lVal);
			}
			DsError.ThrowExceptionForHR(hr);
		}
		/// <summary>
		/// Turns the decoder's bitmask of supported formats into one TVFormat per set bit.
		/// </summary>
		protected virtual ArrayList ListAllTVFormats(ICaptureGraphBuilder2 capGraph, IBaseFilter filter)
		{
			int hr = 0;
			IAMAnalogVideoDecoder vdec = (filter as IAMAnalogVideoDecoder);
			ArrayList formats = new ArrayList();
			long lVal = 0;

			if(vdec != null)
			{
				hr = vdec.get_AvailableTVFormats(ref lVal);
			}
			DsError.ThrowExceptionForHR(hr);
			// Tests each single-bit value 1, 2, 4 … 0x100000, which is 21 bits in all. A mask of
			// 0x5 yields formats for 1 and 4.
			for(int i = 1;i<=0x100000;i*=2)
			{
				if(i == (i & lVal))
				{
					formats.Add(new TVFormat(i));
				}
			}
			TVFormat test = new TVFormat((int)lVal);

			return formats;
		}
		#endregion
		#region WindowsMediaLib wrappers
		/// <summary>
		/// Gets the Windows Media writer's advanced interface from the ASF filter through its
		/// service provider. It returns null when the filter has no service provider and throws
		/// when the service does not yield IWMWriterAdvanced.
		/// </summary>
		protected IWMWriterAdvanced GetWriterAdvanced(IBaseFilter asfWriter)
		{
			IWMWriterAdvanced pWriterAdvanced = null;

			WindowsMediaLib.IServiceProvider pServiceProvider = asfWriter as WindowsMediaLib.IServiceProvider;
			if(pServiceProvider!=null)
			{
				object pUnk;
				// The service is requested under the IWMWriterAdvanced2 identifier, and the result
				// is then cast to the base interface.
				WMError.ThrowExceptionForHR(pServiceProvider.QueryService(typeof(IWMWriterAdvanced2).GUID, typeof(IWMWriterAdvanced2).GUID, out pUnk));
				pWriterAdvanced = pUnk as IWMWriterAdvanced;
				if (pWriterAdvanced==null)
					throw new Exception("Can't get IWMWriterAdvanced");
			}
			return pWriterAdvanced;
		}
		/// <summary>
		/// Detaches every sink from the writer and throws on the first failed call.
		/// </summary>
		protected void RemoveAllSinks(IWMWriterAdvanced pWriterAdvanced)
		{
			IWMWriterSink pSink;
			int cSinks;
			WMError.ThrowExceptionForHR(pWriterAdvanced.GetSinkCount(out cSinks));
			// Walking from the highest index down means removing a sink never shifts the indexes
			// of the sinks still to visit.
			for (int i=cSinks-1; i>=0; i--)
			{
				WMError.ThrowExceptionForHR(pWriterAdvanced.GetSink(i, out pSink));
				WMError.ThrowExceptionForHR(pWriterAdvanced.RemoveSink(pSink));
			}
		}
		#endregion
		#region List Filter categories
		/// <summary>
		/// Collects the routable video inputs of every crossbar upstream of the device. Each entry
		/// is a VideoInputConnector holding the crossbar and its input and output pin indexes.
		/// </summary>
		protected ArrayList ListVideoInputPorts(ICaptureGraphBuilder2 graphBuilder, IBaseFilter deviceFilter)
		{
			// Create a  collection of the crossbar objects that can connect to the video device 
			// and will stop searching if it doesn't find at least one crossbar. 
			// Normally a device will have one crossbar, or for multiple inputs there will 
			// be one crossbar per input. Typically, you'll find one input is for TV Tuner; 
			// the others are composite and S-Video. 
			ArrayList crosses = new ArrayList();

			ArrayList ports = new ArrayList();
			int hr;

			DsGuid rDir = (DsGuid)FindDirection.UpstreamOnly;
			Guid iid = typeof(IAMCrossbar).GUID;
			DsGuid nothing = (DsGuid)Guid.Empty;

			object crossbarObj, pObj;//IAMCrossbar
			// Each crossbar found becomes the starting point of the next upstream search. A chain
			// of crossbars is followed until a search fails, returns nothing, or returns an object
			// that is not a crossbar.
			hr = graphBuilder.FindInterface(rDir, nothing, deviceFilter, ref iid, out crossbarObj);
			while(hr == 0 && crossbarObj != null)
			{
				if(crossbarObj is IAMCrossbar)
				{
					crosses.Add(crossbarObj as IAMCrossbar);
					hr = graphBuilder.FindInterface(rDir, nothing, crossbarObj as IBaseFilter, ref iid, out pObj);
					crossbarObj = pObj;
				}
				else
				{
					crossbarObj = null;
				}
			}

			int cntOut = 0, cntIn = 0, iOut, iIn;
			DShowNET.PhysicalConnectorType pType = default(DShowNET.PhysicalConnectorType);
			foreach(IAMCrossbar crossbar in crosses)
			{
				hr = crossbar.get_PinCounts(ref cntOut, ref cntIn);
				// Every output/input pair that CanRoute accepts produces an entry, so an input
				// that can reach two outputs appears twice, with different output indexes.
				for(iOut = 0; iOut < cntOut; iOut++)
				{
					for(iIn = 0; iIn < cntIn; iIn++)
					{
						hr = crossbar.CanRoute(iOut, iIn);
						if(hr == 0)
						{
							int relatedPin = 0;
							hr = crossbar.get_CrossbarPinInfo(true, iIn, ref relatedPin, ref pType);  // true .. input pin
							if(hr < 0)	Marshal.ThrowExceptionForHR(hr);

							VideoInputConnector vic = new VideoInputConnector(crossbar, pType, iIn, iOut);

							// Keep only the video connectors
							if(pType <= DShowNET.PhysicalConnectorType.Video_Black)
							{
								ports.Add(vic);
							}
						}
					}
				}
			}
			return ports;
		}
		/// <summary>
		/// Lists the input pins of an audio filter that implements IAMAudioInputMixer, each wrapped
		/// as an AudioInputConnector. Any other filter yields an empty list.
		/// </summary>
		protected virtual ArrayList ListAudioInputPorts(ICaptureGraphBuilder2 graphBuilder, IBaseFilter deviceFilter)
		{
			ArrayList ports = new ArrayList();
			if(deviceFilter is IAMAudioInputMixer)
			{
				int hr;
				IEnumPins ppEnum = null;
				hr = deviceFilter.EnumPins(ref ppEnum);
				ppEnum.Reset();
				if(hr == 0 && ppEnum != null)
				{
					IPin[] pins = new IPin[1];
					IntPtr[ ] sPins = new IntPtr[1];
                    int cnt = 0;
					do
					{
						// get next pin
						hr = ppEnum.Next(1, sPins, ref cnt);
						for(int i = 0;i<cnt;i++)
						{
							pins[i] = (IPin)Marshal.GetObjectForIUnknown(sPins[i]);
						}
						if(hr == 0 && pins[0] != null)
						{
							PinDirection pinDir = PinDirection.Output;
							hr = pins[0].QueryDirection(ref pinDir);
							if (hr == 0)
							{
								if (pinDir == PinDirection.Input)
								{
									AudioInputConnector aic = new AudioInputConnector(pins[0]);
									ports.Add(aic);
								}
							}
							// Clearing the slot keeps the last pin from being handled again when
							// the next call returns nothing.
							pins[0] = null;
						}
					}while(cnt > 0);
					DsCom.ReleaseComObject(ppEnum);
					ppEnum = null;
				};
				return ports;
			}
			else
			{
				return ports;
			}
		}
		#endregion


		/// <summary>
		/// Enumerates the filters of a device category as AVCodec entries. The list always starts
		/// with a "None" entry that has no moniker, and DMO-wrapped filters are left out.
		/// </summary>
		protected static ArrayList getFiltersByCategory(Guid category)
		{
			int	unused = 0;
			IEnumMoniker classEnum = null;
			IntPtr ptrCreateDevEnum;
			int selected = 1;
			IMoniker[] moniker = new IMoniker[1];

			ArrayList availableInputs = new ArrayList();

			AVCodec codec = new AVCodec("None", null);
			availableInputs.Add(codec);

			//
			// Can't instantiate active movie filter enumerator directly from C#
			// Platform invokation doesn't work: e_NOINTERFACE due to wrong signature (IEnumMoniker***)?
			// Use old C style instantiation instead:
			//
			Guid CLSID_SystemDeviceEnum   = Clsid.SystemDeviceEnum;
			// The system device enumerator is created as a raw pointer and then wrapped as
			// ICreateDevEnum.
			unused = CoCreateInstance(ref CLSID_SystemDeviceEnum, (IntPtr)0, selected, ref IID_ICreateDevEnum, out ptrCreateDevEnum);

			//
			// Give the pointer to enumerator interface to our C# wrapped COMlib intyerface:
			// (grabbing implementation from DSHOWlib:)
			//
			DShowNET.Device.ICreateDevEnum enumDev = (DShowNET.Device.ICreateDevEnum) Marshal.GetObjectForIUnknown(ptrCreateDevEnum);

			//
			// CreateClassEnumerator gives classEnum, selection of devices of a 
			// given category depending on the category guid.
			//
			enumDev.CreateClassEnumerator(ref category, ref classEnum, 0);

			while (true)
			{
				// IEnumMoniker.Next fills in an array of requested monikers, which is returned (esize) 
				// -> 1, so we actually get one filter returned, if positive result
				IntPtr esize = new System.IntPtr(0);
				// ThrowExceptionForHR throws only on failure codes. The nonzero success code
				// returned when no more monikers remain therefore reaches the break below.
				unused = classEnum.Next(1, moniker, esize);
				Marshal.ThrowExceptionForHR(unused);

				if (unused != 0 || moniker[0] == null)
					break; // nothing returned

				// instantiate codec object - Get 'FriendlyName'
				object bagObj;
				DShowNET.Device.IPropertyBag bag;
				// Bind the moniker to the property bag, bagObj
				moniker[0].BindToStorage(null, null, ref IID_IPropertyBag, out bagObj);
				// handle errors
				Marshal.ThrowExceptionForHR(unused);

				// typecase to property bag interface (Wrapping the GetObject result)
				bag = (DShowNET.Device.IPropertyBag)bagObj;

				// Found filters are stored in availableInputs ArrayList
				object val = "";
				// Retrieves the next property in a bag ("FriendlyName")
				bag.Read("FriendlyName", ref val, (IntPtr)0);

				// The friendly name from the moniker's property bag becomes the codec name, and
				// the moniker is kept for later binding.
				codec = new AVCodec(val as string, moniker[0]);
				if(!isFilterDMO(moniker[0]))
				{
					availableInputs.Add(codec);
				}
			}

			return availableInputs;
		}

		protected static bool isFilterDMO(IMoniker moniker)
		{
			string Name;
			string search = @"@device:dmo:";
			moniker.GetDisplayName(null, null, out Name);
			if (String.Compare(Name, 0, search, 0, search.Length, false) == 0)
			{
				return true;
			}
			return false;
		}

		#region Properties

		/// <summary>
		/// The getter rebuilds the connector list and asks each crossbar which input feeds the
		/// connector's output. If several match, the last one wins; null means none is routed. The
		/// setter routes the connector's output to its input and throws on a failure code.
		/// </summary>
		public virtual VideoInputConnector CurrentVideoInputConnector
		{
			get
			{
				VideoInputConnector currput = null;
				ArrayList lvports = ListVideoInputPorts(capGraph, capFilter);
				foreach(VideoInputConnector lvtm in lvports)
				{
					int cri = -1;
                    lvtm.crossbar.get_IsRoutedTo(lvtm.outPin, ref cri);

					if(cri == lvtm.inPin)
					{
						currput = lvtm;
					}
				}
				return currput;
			}
			set
			{
				int hr = value.crossbar.Route(value.outPin, value.inPin);
				if(hr < 0)
				{
					Marshal.ThrowExceptionForHR(hr);
				}
			}
		}
		public virtual ArrayList AllVideoInputConnectors
		{
			get
			{
				return ListVideoInputPorts(capGraph, capFilter);
			}
		}

		/// <summary>
		/// When there is exactly one connector, the getter returns it without asking the mixer.
		/// Otherwise it returns the last pin whose mixer reports enabled, or null. The setter
		/// enables the given pin and leaves the others as they are.
		/// </summary>
		public virtual AudioInputConnector CurrentAudioInputConnector
		{
			get
			{
				AudioInputConnector currput = null;
				ArrayList laports = ListAudioInputPorts(capGraph, audioCapFilter);
				// only way to identify if AudioInputConnector was selected with
				// is to look at mixer IAMAudioInputMixer -> 
				// 'this pin on mixer should set volume' -> Enable->true
				if (laports.Count == 1)
					return laports[0] as AudioInputConnector;

				foreach(AudioInputConnector laim in laports)
				{
					IAMAudioInputMixer mixer = (IAMAudioInputMixer) laim.Pin;
					bool pinOnMixerIsEnabled = false;

                    mixer.get_Enable(ref pinOnMixerIsEnabled);

					if(pinOnMixerIsEnabled)
					{
						currput = laim;
					}
				}
				return currput;
			}
			
			set
			{
				// setting the value means enabling the correct pin
				// on the mixer
				(value.Pin as IAMAudioInputMixer).put_Enable(true);
			}
		}
		public virtual ArrayList AllAudioInputConnectors
		{
			get
			{
				return ListAudioInputPorts(capGraph, audioCapFilter);
			}
		}

		/// <summary>
		/// The profile is always stored. It goes to the writer at once only after the graph exists;
		/// otherwise ConfigAsf applies it when the writer is created.
		/// </summary>
		public virtual VideoProfile CurrentVideoProfile
		{
			get
			{
				return currentVideoProfile;
			}
			set
			{
				currentVideoProfile = value;

				if(graphGenerated)
					SetVideoQuality(asfWriter, currentVideoProfile);
			}
		}

		public virtual TVFormat CurrentTVFormat
		{
			get
			{
				return GetTVFormat(capGraph, capFilter);
			}
			set
			{
				SetTVFormat(capGraph, capFilter, value);
			}
		}
        /// <summary>
        /// Lists audio capture devices with IDs in enumeration order, matching the indexes Init
        /// expects. In each name, every \ / : ? * | " &lt; &gt; is replaced by an underscore.
        /// </summary>
        public static ArrayList AudioDevices
        {
            get
            {
                ArrayList ret = new ArrayList();

				int i = 0;

				// To create a filter, we first need an enumerator
                ArrayList adevs = new ArrayList();
				bool b = DsDev.GetDevicesOfCat(FilterCategory.AudioInputDevice, ref adevs);
                // ToArray runs before the success check. If enumeration fails, an empty list is
                // returned.
                Array adevarr = adevs.ToArray(typeof(DsDevice));

                if (!b)
                    return new ArrayList(0);

				foreach (DsDevice dev in adevarr)
				{
					AVDevice newDev;

					newDev.ID = i;
					newDev.Name = dev.Name;
					newDev.Name = newDev.Name.Replace(@"\", "_");
					newDev.Name = newDev.Name.Replace("/", "_");
					newDev.Name = newDev.Name.Replace(":", "_");
					newDev.Name = newDev.Name.Replace("?", "_");
					newDev.Name = newDev.Name.Replace("*", "_");
					newDev.Name = newDev.Name.Replace("|", "_");
					newDev.Name = newDev.Name.Replace("\"", "_");
					newDev.Name = newDev.Name.Replace("<", "_");
					newDev.Name = newDev.Name.Replace(">", "_");
					ret.Add(newDev);

					i++;
				}
				return ret;
            }
        }

		/// <summary>
		/// Works like AudioDevices, but skips devices whose name ends in "(VFW)". The counter still
		/// advances for skipped devices, so each remaining ID equals the device's index in the full
		/// list Init uses. For example, devices A, B (VFW), C give IDs 0 and 2.
		/// </summary>
		public static ArrayList VideoDevices
		{
			get
			{
				int		i= 0;
				ArrayList ret = new ArrayList();

				ArrayList vdevs = new ArrayList();
                bool b = DsDev.GetDevicesOfCat(FilterCategory.VideoInputDevice, ref vdevs);

				if (!b)
                    return new ArrayList(0);

                Array vdevarr = vdevs.ToArray(typeof(DsDevice));

                foreach (DsDevice dev in vdevarr)
				{	
					AVDevice newDev;

					newDev.ID = i;
					newDev.Name = dev.Name;
					newDev.Name = newDev.Name.Replace(@"\", "_");
					newDev.Name = newDev.Name.Replace("/", "_");
					newDev.Name = newDev.Name.Replace(":", "_");
					newDev.Name = newDev.Name.Replace("?", "_");
					newDev.Name = newDev.Name.Replace("*", "_");
					newDev.Name = newDev.Name.Replace("|", "_");
					newDev.Name = newDev.Name.Replace("\"", "_");
					newDev.Name = newDev.Name.Replace("<", "_");
					newDev.Name = newDev.Name.Replace(">", "_");
					// The suffix is taken from the unmodified device name.
					string lastfive = dev.Name.Substring(dev.Name.Length -5, 5);
					if(String.Compare(@"(VFW)", lastfive) != 0)
					{
						ret.Add(newDev);
					}
					i++;
				}
				return ret;
			}
		}

		/// <summary>
		/// Recomputed from the decoder on every read.
		/// </summary>
		public virtual ArrayList AllTVFormats
		{
			get
			{
				return ListAllTVFormats(capGraph, capFilter);
			}
		}
		/// <summary>
		/// Country code of the tuner found on the capture video pin. The getter returns -1 when no
		/// tuner is found, and neither accessor reports a failed HRESULT.
		/// </summary>
		public virtual int CountryCode
		{
			get
			{
				int hr = 0;
				object obj = null;
				DsGuid category = (DsGuid)PinCategory.Capture;
				DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
				Guid iid = typeof(IAMTVTuner).GUID;
				capGraph.FindInterface(category, mediaType, capFilter, ref iid, out obj);
				IAMTVTuner iamTv = (IAMTVTuner) obj;
				int retVal = -1;
				if(iamTv != null)
				{
					hr = iamTv.get_CountryCode(ref retVal);
				}
				return retVal;
			}
			set
			{
				int hr = 0;
				object obj = null;
				DsGuid category = (DsGuid)PinCategory.Capture;
				DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
				Guid iid = typeof(IAMTVTuner).GUID;
				capGraph.FindInterface(category, mediaType, capFilter, ref iid, out obj);
				IAMTVTuner iamTv = (IAMTVTuner) obj;
				if(iamTv != null)
				{
					hr = iamTv.put_CountryCode(value);
				}
			}
		}
		/// <summary>
		/// The getter returns -1 when no tuner is found. The setter selects the channel with
		/// default subchannels, throws on a failed HRESULT, and does nothing when there is no
		/// tuner.
		/// </summary>
		public virtual int Channel
		{
			get
			{
				int hr = 0;
				object obj = null;
				DsGuid category = (DsGuid)PinCategory.Capture;
				DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
				Guid iid = typeof(IAMTVTuner).GUID;
				capGraph.FindInterface(category, mediaType, capFilter, ref iid, out obj);
				IAMTVTuner iamTv = (IAMTVTuner) obj;
				int lVal = -1;
				int lOut = 0;
				int lIn = 0;
				if(iamTv != null)
				{
					hr = iamTv.get_Channel(ref lVal, ref lOut, ref lIn);

				}
				return lVal;
			}

			set
			{
				int hr = 0;
				object obj = null;
				DsGuid category = (DsGuid)PinCategory.Capture;
				DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
				Guid iid = typeof(IAMTVTuner).GUID;
				capGraph.FindInterface(category, mediaType, capFilter, ref iid, out obj);
				IAMTVTuner iamTv = (IAMTVTuner) obj;
				if(iamTv != null)
				{
					hr = iamTv.put_Channel(value, AMTunerSubChannel.Default, AMTunerSubChannel.Default);
				}
				DsError.ThrowExceptionForHR(hr);
			}
		}
		/// <summary>
		/// Reads or sets the input type of tuner input 0. Without a tuner, the getter returns -1
		/// cast to ETunerInputType and the setter does nothing. Values cross between
		/// ETunerInputType and TunerInputType by plain cast, so their numeric values must line up.
		/// </summary>
		public virtual ETunerInputType TunerType
		{
			get
			{
				int hr = 0;
				object obj = null;
				DsGuid category = (DsGuid)PinCategory.Capture;
				DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
				Guid iid = typeof(IAMTVTuner).GUID;
				capGraph.FindInterface(category, mediaType, capFilter, ref iid, out obj);
				IAMTVTuner iamTv = (IAMTVTuner) obj;
				TunerInputType lVal = (TunerInputType)(-1);
				if(iamTv != null)
				{
					hr = iamTv.get_InputType(0, ref lVal);
				}
				return (ETunerInputType)lVal;
			}
			set
			{
				int hr = 0;
				object obj = null;
				DsGuid category = (DsGuid)PinCategory.Capture;
				DsGuid mediaType = (DsGuid)DShowNET.MediaType.Video;
				Guid iid = typeof(IAMTVTuner).GUID;
				capGraph.FindInterface(category, mediaType, capFilter, ref iid, out obj);
				IAMTVTuner iamTv;
				hr = 0;
				iamTv = (IAMTVTuner) obj;
				TunerInputType lVal = (TunerInputType) value;
				if(iamTv != null)
				{
					hr = iamTv.put_InputType(0, lVal);
				}
				DsError.ThrowExceptionForHR(hr);
			}
		}

		/// <summary>
		/// Path used by SaveSettings. LoadSettings takes its path as an argument instead.
		/// </summary>
		public virtual string SettingsFile
		{
			get { return m_settingsFile; }
			set { m_settingsFile = value; }
		}
		/// <summary>
		/// Indexes recorded by the last successful Init.
		/// </summary>
		public virtual int CurrentVideoDevice
		{
			get { return VideoDevice; }
		}
		public virtual int CurrentAudioDevice
		{
			get { return AudioDevice; }
		}
		/// <summary>
		/// Reflects m_bRunning, which is not assigned anywhere in this class.
		/// </summary>
		public bool IsStarted
		{
			get { return m_bRunning; }
		}
		#endregion
	}
}
