/*
 * Records a capture device to an AVI file through a DirectShow graph while keeping a live preview
 * running. SetupGraph builds the graph once, with the capture filters, optional codec filters, a
 * tee and an audio renderer, and wires it for preview only. Start tears the graph down with
 * breakGraphConnections and rewires it with buildGraphConnections(false), so that encoded streams
 * reach an AVI mux that writes to a temporary file. Stop moves that file to the chosen name and
 * goes back to preview. Each rebuild replaces the graph object, so the preview window's caption,
 * position, size, style and owner are saved before it and put back after it. Settings go to and
 * from an XML file whose element names LoadSettings and SaveSettings share, with codecs stored as
 * indices into the system codec lists.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Collections;
using DShowNET;
using DShowNET.Device;

using WindowsMediaLib;

namespace AsfStream
{
	/// <summary>
	/// This class is used to encode a stream to an avi-file on the fly.
	/// </summary>
	public class AviEncoder : Encoder, IDisposable
	{
		/// <summary>
		/// Codec filters bound from the selected codecs' monikers in SetupGraph; they stay null
		/// when a codec has no moniker, and RenderStream then connects the capture pin to the mux
		/// with no encoder in between.
		/// </summary>
		protected IBaseFilter videoEncoder = null;
		protected IBaseFilter audioEncoder = null;
    
		/// <summary>
		/// Set through the ref argument of SetOutputFileName each time the output file is assigned,
		/// so after every rebuild these refer to the mux and writer of the current graph.
		/// </summary>
		protected IBaseFilter aviMuxer = null;
		protected IBaseFilter fileWriter = null;
		protected IFileSinkFilter fileSinkFilter = null;

		/// <summary>
		/// Field initializers run before every constructor body, so reading index 0 needs at least
		/// one audio and one video compressor to be registered, even when a constructor replaces
		/// both values afterwards.
		/// </summary>
		protected AVCodec audioCodec = (AVCodec)AllAudioCodecs[0];
		protected AVCodec videoCodec = (AVCodec)AllVideoCodecs[0];

		protected static Guid CLSID_AviMuxer = new Guid(0xE2510970, 0xF137, 0x11CE, 0x8B, 0x67, 0x00, 0xAA, 0x00, 0xA3, 0xF1, 0xA6);
		protected static Guid CLSID_FileWriter = new Guid(0x8596E5F0, 0x0DA5, 0x11D0, 0xBD, 0x21, 0x00, 0xA0, 0xC9, 0x11, 0xCE, 0x86);

		// temporary storage for windows properties
		private string caption;
		/// <summary>
		/// Filled from the old graph's video window in breakGraphConnections and written to the new
		/// graph's window in restoreWindowOptions, because the window interface belongs to the
		/// graph object that is released.
		/// </summary>
		private int posx, posy;
		private int height, width;
		private int style;
		private IntPtr owner;

		/// <summary>
		/// If this constructor is used Init(...) has to be called to initialize object!
		/// </summary>
		public AviEncoder()
		{
		}

		/// <summary>
		/// Shortform for opening a valid .settings-file.almost all the stuff can be configured in the given configfile
		/// </summary>
		/// <param name="szFileName">The name of the existing configfile</param>
		/// <param name="videodev">index of the videodevice to use</param>
		public AviEncoder(string szFileName, int videodev)
		{
			// Path.GetTempFileName creates an empty file and returns its name; the AVI mux records
			// into it, and Stop later moves it to the name the user chose.
			string temp = Path.GetTempFileName();
			m_tmpfile = temp;

			// Unlike the one-argument constructor, this one stores the settings path before
			// loading, so SaveSettings can still write the file even if loading failed and the
			// defaults were used.
			m_settingsFile = szFileName;
			StreamConfigs settings;
			try
			{
				m_settingsFile = szFileName;
				// LoadSettings throws only when the file cannot be loaded as XML, because bad or
				// missing elements fall back to defaults inside it; that single failure routes to
				// the default graph below.
				settings = LoadSettings(szFileName);
			}
			catch(Exception)
			{
				// no valid settings-file is provided, so we just build a standard-graph, 
				// user must care by setting up the whole stuff by himself
				Init(videodev, 0, temp, 0, 0);
				return;
			}

			// The device index given as an argument replaces whatever the file says.
			settings.videodevice = videodev;
   
			// The stored indices point into the codec lists as they are enumerated now; if the
			// list order has changed since saving, a different codec is picked, and an index
			// outside the list throws here.
			this.audioCodec = (AVCodec)AllAudioCodecs[settings.audiocodec];
			this.videoCodec = (AVCodec)AllVideoCodecs[settings.videocodec];

			Init(settings.videodevice, settings.audiodevice, temp, 0, 0);

			// -1 means the device default is left unchanged; LoadSettings falls back to 1, not -1,
			// so only a file that explicitly holds -1 skips these.
			if(settings.countrycode != -1)
				CountryCode = settings.countrycode;
			if(settings.channel != -1)
				Channel = settings.channel;
      
			// Connectors are matched by name against the saved string; if several share the name
			// the last one wins, and if none matches the connector that Init chose stays.
			foreach(AudioInputConnector con in AllAudioInputConnectors)
			{
				if(con.Name == settings.currentaudioinputconnector)
				{
					CurrentAudioInputConnector = con;
				}
			}
			foreach(VideoInputConnector con in AllVideoInputConnectors)
			{
				if(con.Name == settings.currentvideoinputconnector)
				{
					CurrentVideoInputConnector = con;
				}
			}
			foreach(VideoProfile profile in VideoProfiles.AllProfiles)
			{
				if(profile.Name == settings.currentvideoprofile)
				{
					CurrentVideoProfile = profile;
				}
			}
			// CurrentTVFormat is rebuilt from the stored integer, which SaveSettings writes from
			// IntValue.
			CurrentTVFormat = new TVFormat(settings.currenttvformat);
		}

		/// <summary>
		/// Shortform for opening a valid .settings-file.allmost all the stuff can be configured in the given configfile
		/// </summary>
		/// <param name="szFileName">The name of the existing configfile</param>
		public AviEncoder(string szFileName)
		{
			string temp = Path.GetTempFileName();
			m_tmpfile = temp;
			StreamConfigs settings;
			try
			{
				settings = LoadSettings(szFileName);
				// The path is kept only after a successful load, so when the file is unreadable
				// m_settingsFile is left unset.
				m_settingsFile = szFileName;
			}
			catch(Exception)
			{
				// no valid settings-file is provided, so we just build a standard-graph, 
				// user must care by setting up the whole stuff by himself

				Init(0, 0, temp, 0, 0);
				return;
			}

			this.audioCodec = (AVCodec)AllAudioCodecs[settings.audiocodec];
			this.videoCodec = (AVCodec)AllVideoCodecs[settings.videocodec];
    
			Init(settings.videodevice, settings.audiodevice, temp, 0, 0);

			if(settings.countrycode != -1)
				CountryCode = settings.countrycode;
			if(settings.channel != -1)
				Channel = settings.channel;
      
			foreach(AudioInputConnector con in AllAudioInputConnectors)
			{
				if(con.Name == settings.currentaudioinputconnector)
				{
					CurrentAudioInputConnector = con;
				}
			}
			foreach(VideoInputConnector con in AllVideoInputConnectors)
			{
				if(con.Name == settings.currentvideoinputconnector)
				{
					CurrentVideoInputConnector = con;
				}
			}
			foreach(VideoProfile profile in VideoProfiles.AllProfiles)
			{
				if(profile.Name == settings.currentvideoprofile)
				{
					CurrentVideoProfile = profile;
				}
			}
			CurrentTVFormat = new TVFormat(settings.currenttvformat);
		}

		/// <summary>
		/// Initialize the graph with the settings in the config struct
		/// </summary>
		/// <param name="settings">a StreamConfigs object containing configurationparameters</param>
		public AviEncoder( StreamConfigs configs )
		{
			string temp = Path.GetTempFileName();
			m_tmpfile = temp;
			
			this.audioCodec = (AVCodec)AllAudioCodecs[configs.audiocodec];
			this.videoCodec = (AVCodec)AllVideoCodecs[configs.videocodec];

			Init(configs.videodevice, configs.audiodevice, temp, 0, 0);
			// Window position comes from the configs; LoadSettings sets both values to -1, so
			// configs built from a file place the window at -1,-1.
			previewWindow.put_Left(configs.window_x);
			previewWindow.put_Top(configs.window_y);

			// -1 leaves the tuner's country code or channel unchanged.
			if(configs.countrycode != -1)
			{
				CountryCode = configs.countrycode;
			}
			if(configs.channel != -1)
			{
				Channel = configs.channel;
			}
      
			foreach(AudioInputConnector con in AllAudioInputConnectors)
			{
				if(con.Name == configs.currentaudioinputconnector)
				{
					CurrentAudioInputConnector = con;
				}
			}
			foreach(VideoInputConnector con in AllVideoInputConnectors)
			{
				if(con.Name == configs.currentvideoinputconnector)
				{
					CurrentVideoInputConnector = con;
				}
			}
			foreach(VideoProfile profile in VideoProfiles.AllProfiles)
			{
				if(profile.Name == configs.currentvideoprofile)
				{
					CurrentVideoProfile = profile;
				}
			}
			CurrentTVFormat = new TVFormat(configs.currenttvformat);
		}

		/// <summary>
		/// If this constructor is used, the codecs can be set manually before Init(...)
		/// </summary>
		public AviEncoder(int iVideoDeviceNum, int iAudioDeviceNum, AVCodec videocodec, AVCodec audiocodec)
		{
			// The codecs must be stored before Init, because SetupGraph binds the encoder filters
			// from these fields.
			string temp = Path.GetTempFileName();
			m_tmpfile = temp;

			this.audioCodec = audiocodec;
			this.videoCodec = videocodec;
			Init(iVideoDeviceNum, iAudioDeviceNum, temp, 0, 0);
		}

		/// <summary>
		/// Clears the whole graph and release the components
		/// </summary>
		public override void Dispose()
		{
			try
			{
				// CloseInterfaces stops the graph and releases the graph builder, both capture
				// filters, the ASF writer and the capture builder; the checks below release the
				// remaining filters. Each one is nulled, so a second call passes over what is
				// already gone.
				CloseInterfaces();
				if (m_mediaCtrl != null) 
				{
					m_mediaCtrl.Stop();
					DsCom.ReleaseComObject(m_mediaCtrl);
				}
				if (previewWindow != null)
				{
					DsCom.ReleaseComObject(previewWindow);
					previewWindow = null;
				}
				if(capFilter != null)
				{
					DsCom.ReleaseComObject(capFilter);
					capFilter = null;
				}
				if(audioCapFilter != null)
				{
					DsCom.ReleaseComObject(audioCapFilter);
					audioCapFilter = null;
				}
				if(audioPlayer != null)
				{
					DsCom.ReleaseComObject(audioPlayer);
					audioPlayer = null;
				}
				if(smartTee != null)
				{
					DsCom.ReleaseComObject(smartTee);
					smartTee = null;
				}
				if(videoEncoder != null)
				{
					DsCom.ReleaseComObject(videoEncoder);
					videoEncoder = null;
				}
				if(audioEncoder != null)
				{
					DsCom.ReleaseComObject(audioEncoder);
					audioEncoder = null;
				}
				if(aviMuxer != null)
				{
					DsCom.ReleaseComObject(aviMuxer);
					aviMuxer = null;
				}
				if(fileWriter != null)
				{
					DsCom.ReleaseComObject(fileWriter);
					fileWriter = null;
				}
				if(m_tmpfile != null)
				{
					// The temporary recording file is removed; after a completed Stop this is the
					// fresh file that breakGraphConnections assigned, not the moved recording.
					File.Delete(m_tmpfile);
				}
				// Any exception in the steps above is swallowed, in which case this line is not
				// reached.
				GC.SuppressFinalize(this);
			}
			catch (Exception )
			{}
		}

		~AviEncoder() 
		{
			// The finalizer calls the same Dispose.
			Dispose();
		}

		#region Overridings

		/// <summary>
		/// Override to grant bcb compatibility
		/// </summary>
		public override void Init( int iVideoDeviceNum, int iAudioDeviceNum, string szFileName, 
			int maxClients, int listenPort )
		{
			// maxClients and listenPort are not used here; the base receives zero for both,
			// whatever the caller passed.
			base.Init(iVideoDeviceNum, iAudioDeviceNum, szFileName, 0, 0);
		}

		/// <summary>
		/// Starts saving to a file
		/// Parameter: szSaveFileName	: filename for streaming encoded data
		///						overWrite	:	if overWrite is true the file before will be overwritten
		/// </summary>
		public override bool Start(string szSaveFileName, bool overWrite)
		{
			if (!m_bRunning)
			{
				// An existing file that may not be overwritten could never receive the recording.
				if(!overWrite && File.Exists(szSaveFileName))
				{
					return false;
				}
				// Recording needs a different set of connections, so the graph is stopped, rebuilt
				// with the encoder path and run again; the AVI mux writes to m_tmpfile, not to
				// szSaveFileName.
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				this.breakGraphConnections();
				this.buildGraphConnections(false);
				DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
				m_bRunning = true;
				// The target name and overwrite flag are only remembered here; Stop uses them when
				// it moves the temporary file.
				m_saveFile = szSaveFileName;
				overwritefile = overWrite;
				previewWindow.SetWindowForeground(0);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Starts saving to a file
		/// </summary>
		public override bool Start()
		{
			if (!m_bRunning)
			{
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				this.breakGraphConnections();
				// The running flag is set before the modal dialog; on cancel the preview graph is
				// rebuilt and the flag is cleared, so the call ends in the same state it started
				// in.
				m_bRunning = true;
				SaveFileDialog sfd = new SaveFileDialog();
				sfd.Filter = "Avi files (*.avi)|*.avi";
				sfd.FilterIndex = 1;
				if(sfd.ShowDialog() == DialogResult.OK)
				{
					// On OK the save target is fixed and overwriting is always allowed, since the
					// dialog has already asked the user.
					this.buildGraphConnections(false);
					DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
					m_saveFile = sfd.FileName;
					overwritefile = true;
					return true;
				}
				else
				{
					this.buildGraphConnections(true);
					DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
					m_bRunning = false;
					return false;
				}
			}
			return false;
		}
    
		/// <summary>
		/// Stop recording
		/// </summary>
		public override void Stop()
		{
			if (m_bRunning)
			{
				// Stopping before the move lets the mux finish writing the temporary file first.
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				// With overwrite allowed, an existing target is deleted so that File.Move, which
				// fails on an existing destination, can succeed; without it, an existing target is
				// kept and the recording stays in the temporary file.
				if(overwritefile && File.Exists(m_saveFile))
				{
					File.Delete(m_saveFile);
				}
				if(!File.Exists(m_saveFile))
				{
					File.Move(this.m_tmpfile, m_saveFile);
				}
				// Going back to preview needs another full rebuild, which also gives the mux a
				// fresh temporary file.
				this.breakGraphConnections();
				this.buildGraphConnections(true);
				DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
				m_bRunning = false;
			}
		}

		/// <summary>
		/// This method returns the current settings of the encoder as struct StreamConfigs.
		/// </summary>
		public override StreamConfigs GetSettings()
		{
			// The base fills the common fields; this override adds the window position and the
			// codec indices.
			StreamConfigs config = base.GetSettings();

			previewWindow.get_Left(out config.window_x);
			previewWindow.get_Top(out config.window_y);
			// Linear search by name for the current codec's position. Example: list [A, B, C] with
			// current codec B gives 1. With no match the result stays -1, and if names repeat the
			// last match wins.
			int i = 0;
			int iset = -1;
			foreach(AVCodec codec in AllAudioCodecs)
			{
				if(this.audioCodec.Name.Equals(codec.Name))
				{
					iset = i;
				}
				i++;
			}
			config.audiocodec = iset;

			i = 0;
			iset = -1;
			foreach(AVCodec codec in AllVideoCodecs)
			{
				if(this.videoCodec.Name.Equals(codec.Name))
				{
					iset = i;
				}
				i++;
			}
			config.videocodec = iset;
			
			return config;
		}

		/// <summary>
		/// Save the current settings back to the file
		/// </summary>
		public override void SaveSettings()
		{
			// Without a known settings path nothing is written; constructors only set the path
			// when they are given a settings file.
			if(m_settingsFile != null)
			{
				// The XmlTextWriter creates or overwrites the file at once, so the old settings
				// are gone even if a later step fails.
				XmlTextWriter xmlWriter = new XmlTextWriter(m_settingsFile,System.Text.Encoding.UTF8 );
				xmlWriter.Formatting = Formatting.Indented;
				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("StreamSettings");
				// Each property is read inside its own try, so a property whose read throws only
				// drops its element and the rest are still written.
				try
				{
					xmlWriter.WriteElementString("VideoDevice", VideoDevice.ToString());
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("AudioDevice", AudioDevice.ToString());
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("Channel", Channel.ToString());
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("CountryCode", CountryCode.ToString());
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("CurrentAudioInputConnector", CurrentAudioInputConnector.Name);
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("CurrentVideoInputConnector", CurrentVideoInputConnector.Name);
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("CurrentTVFormat", CurrentTVFormat.IntValue.ToString());
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("CurrentVideoProfile", CurrentVideoProfile.Name);
				} catch (Exception ) { }
				try
				{
					xmlWriter.WriteElementString("TunerType", ((int)TunerType).ToString());
				} catch (Exception ) { }
      
				// Same name-to-index search as in GetSettings; -1 is written when the current
				// codec is no longer in the list, and loading that value makes the constructors'
				// list index throw.
				int i = 0;
				int iset = -1;
				foreach(AVCodec codec in AllAudioCodecs)
				{
					if(this.audioCodec.Name.Equals(codec.Name))
					{
						iset = i;
					}
					i++;
				}
          
				try
				{
					xmlWriter.WriteElementString("AudioCodec", iset.ToString());
				} catch (Exception ) { }

				i = 0;
				iset = -1;
				foreach(AVCodec codec in AllVideoCodecs)
				{
					if(this.videoCodec.Name.Equals(codec.Name))
					{
						iset = i;
					}
					i++;
				}
				try
				{
					xmlWriter.WriteElementString("VideoCodec", iset.ToString());
				} catch (Exception ) { }

				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndDocument();
				xmlWriter.Close();
			}
		}

		/// <summary>
		/// This method builds the graph and runs it
		/// </summary>
		protected override void SetupGraph(DsDevice video_dev, DsDevice audio_dev, string szFileName)
		{
			// The device is kept in a field before the graph is built, so it is stored even if the
			// build fails.
			cur_video_dev = video_dev;
			m_graphBuilder = (IFilterGraph2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.FilterGraph, true));
			try
			{
				capGraph = (ICaptureGraphBuilder2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.CaptureGraphBuilder2, true));
				// The audio renderer plays the captured sound and the tee splits the audio stream,
				// so one copy goes to the speaker and the other to the encoder when recording.
				audioPlayer = (IBaseFilter) Activator.CreateInstance(DsCom.GetTypeFromCLSID(VideoCapture.CLSID_AudioRender, true));  
				smartTee = (IBaseFilter)Activator.CreateInstance(DsCom.GetTypeFromCLSID(VideoCapture.CLSID_InfTee, true));
				DsError.ThrowExceptionForHR(capGraph.SetFiltergraph((IGraphBuilder)m_graphBuilder));

				string capDevName;
				// Each device is bound through its moniker's display name, which gives a filter
				// object that can be added to the graph.
				video_dev.Mon.GetDisplayName(null, null, out capDevName);
				capFilter = (IBaseFilter)DsCom.BindToMoniker( capDevName );
				DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter(capFilter, "Video Capture Device"));

				audio_dev.Mon.GetDisplayName(null, null, out capDevName);
				audioCapFilter = (IBaseFilter)DsCom.BindToMoniker( capDevName );
				DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter(audioCapFilter, "Audio Capture Device"));

				// A codec without a moniker gets no filter, and the matching encoder field stays
				// null.
				if(audioCodec.Moniker != null)
				{
					audioCodec.Moniker.GetDisplayName(null,null,out capDevName);
					audioEncoder = (IBaseFilter)DsCom.BindToMoniker(capDevName);
					DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter(audioEncoder,"Audio Codec"));
				}

				if(videoCodec.Moniker != null)
				{
					videoCodec.Moniker.GetDisplayName(null,null,out capDevName);
					videoEncoder = (IBaseFilter)DsCom.BindToMoniker(capDevName);
					DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter(videoEncoder,"Video Codec"));
				}

				Guid subType = MediaSubType.Avi;
				// The capture graph builder creates the AVI mux and file writer, adds them to the
				// graph and hands back the mux through the ref argument and the sink interface
				// through the out argument.
				DsError.ThrowExceptionForHR(capGraph.SetOutputFileName(ref subType,szFileName,ref aviMuxer, out fileSinkFilter));
				fileWriter = (IBaseFilter)fileSinkFilter;

				DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter(smartTee, "SmartTee"));
				DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter(audioPlayer, "Audio Player"));
                
				// The first wiring is preview only; the mux and writer stay unconnected until
				// Start rebuilds the graph.
				buildGraphConnections(true);
       
				AutoConfigVideoInput(capGraph,capFilter);

				// Media control and video window are the same graph object queried for other
				// interfaces, so they become invalid whenever the graph is released.
				m_mediaCtrl = m_graphBuilder as IMediaControl;
				previewWindow = m_graphBuilder as IVideoWindow;

				DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
				graphGenerated = true;
				setOwner(this.m_Owner);
			}
			catch(Exception e)
			{
				// On failure the device filters and the capture builder are released and nulled
				// before the exception is raised again, and graphGenerated stays false.
				if (capFilter != null)
				{
					DsCom.ReleaseComObject(capFilter);
					capFilter = null;
				}
				if (audioCapFilter != null)
				{
					DsCom.ReleaseComObject(audioCapFilter);
					audioCapFilter = null;
				}
				if (capGraph != null)
				{
					DsCom.ReleaseComObject(capGraph);
					capGraph = null;
				}
				graphGenerated = false;
				throw e;
			}
		}

		/// <summary>
		/// Build graph connections
		/// </summary>
		/// <param name="previewOnly">prepare for previewing, skip encoder if true</param>
		protected virtual void buildGraphConnections(bool previewOnly)
		{
			int hr;
			// Every RenderStream is tried with progressively looser arguments, first a specific
			// pin category and media type, then interleaved, then any pin; the next attempt runs
			// only while hr is negative, and the last result is checked.
			if(!previewOnly)
			{
				// Audio capture always goes into the tee first, so the tee can send it to both the
				// encoder and the audio renderer.
				hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Audio, this.audioCapFilter, null, this.smartTee);
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Interleaved, this.audioCapFilter, null, this.smartTee);
				}
				if(hr < 0)
				{
					hr = capGraph.RenderStream(null, null, this.audioCapFilter, null, this.smartTee);
				}
				DsError.ThrowExceptionForHR(hr);

				//render streams (ie chaining together the two)
				hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Video, this.capFilter, this.videoEncoder, this.aviMuxer);
				if(hr < 0)
				{
					hr=0;
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Interleaved, this.capFilter, this.videoEncoder, this.aviMuxer);
				}
				if(hr < 0)
				{
					hr=0;
					hr = capGraph.RenderStream(null, null, this.capFilter, this.videoEncoder, this.aviMuxer);
				}

				DsError.ThrowExceptionForHR(hr);

				//render video preview
				hr = capGraph.RenderStream(PinCategory.Preview, MediaType.Video, this.capFilter, null, null);
				DsError.ThrowExceptionForHR(hr);
				// Window settings are put back only after a video renderer is in the graph; the
				// null check skips this while no window interface is held yet.
				restoreWindowOptions();

				// Tee to audio encoder to mux, so the recorded file holds both the audio and the
				// video stream.
				hr = capGraph.RenderStream(null, null, this.smartTee, this.audioEncoder, this.aviMuxer);
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Interleaved, this.smartTee, this.audioEncoder, this.aviMuxer);
				}
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Audio, this.smartTee, this.audioEncoder, this.aviMuxer);
				}
				DsError.ThrowExceptionForHR(hr);

				// The second tee output goes to the audio renderer, so sound stays audible while
				// recording.
				hr = capGraph.RenderStream(null, null, this.smartTee, null, this.audioPlayer);
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Audio, this.smartTee, null, this.audioPlayer);
				}
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Interleaved, this.smartTee, null, this.audioPlayer);
				}
				DsError.ThrowExceptionForHR(hr);
			}
			else
			{
				// Preview only: the same audio path into the tee and on to the renderer, but
				// neither encoder nor mux is connected.
				hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Audio, this.audioCapFilter, null, this.smartTee);
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Interleaved, this.audioCapFilter, null, this.smartTee);
				}
				if(hr < 0)
				{
					hr = capGraph.RenderStream(null, null, this.audioCapFilter, null, this.smartTee);
				}
				DsError.ThrowExceptionForHR(hr);

				//render video preview
				hr = capGraph.RenderStream(null, null, this.capFilter, null, null);
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Preview, MediaType.Interleaved, this.capFilter, null, null);
				}
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Preview, MediaType.Video, this.capFilter, null, null);
				}
				DsError.ThrowExceptionForHR(hr);
				restoreWindowOptions();

				hr = capGraph.RenderStream(null, null, this.smartTee, null, this.audioPlayer);
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Audio, this.smartTee, null, this.audioPlayer);
				}
				if(hr < 0)
				{
					hr = capGraph.RenderStream(PinCategory.Capture, MediaType.Interleaved, this.smartTee, null, this.audioPlayer);
				}

				DsError.ThrowExceptionForHR(hr);
			}
		}

		/// <summary>
		/// This method deletes all connections and builds a new and empty graph.
		/// </summary>
		protected virtual void breakGraphConnections()
		{
			// The old graph's window state is saved before the graph is released, because the new
			// graph creates a new window.
			previewWindow.get_Caption(out caption);
			previewWindow.get_Top(out posy);
			previewWindow.get_Left(out posx);  
			previewWindow.get_Height(out height);
			previewWindow.get_Width(out width);
			previewWindow.get_WindowStyle(out style);
			previewWindow.get_Owner(out owner);

			// The filters are taken out of the old graph so the same objects can be added to the
			// new graph below; they are kept, and their hardware is not bound again.
			int hr = m_graphBuilder.RemoveFilter(capFilter);
			DsError.ThrowExceptionForHR(hr);

			hr = m_graphBuilder.RemoveFilter(audioCapFilter);
			DsError.ThrowExceptionForHR(hr);

			if(this.audioEncoder != null)
				hr = m_graphBuilder.RemoveFilter(audioEncoder);
			DsError.ThrowExceptionForHR(hr);

			if(this.videoEncoder != null)
				hr = m_graphBuilder.RemoveFilter(videoEncoder);
			DsError.ThrowExceptionForHR(hr);

			hr = m_graphBuilder.RemoveFilter(this.smartTee);
			DsError.ThrowExceptionForHR(hr);

			hr = m_graphBuilder.RemoveFilter(this.audioPlayer);
			DsError.ThrowExceptionForHR(hr);

			// The old graph and capture builder are released and replaced; previewWindow and
			// m_mediaCtrl are taken from the new graph at once, because the old ones belong to the
			// released object.
			DsCom.ReleaseComObject(m_graphBuilder);
			DsCom.ReleaseComObject(capGraph);

			m_graphBuilder = null;
			capGraph = null;

			m_graphBuilder = (IFilterGraph2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.FilterGraph, true));
			capGraph = (ICaptureGraphBuilder2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.CaptureGraphBuilder2, true));
     
			hr = capGraph.SetFiltergraph((IGraphBuilder)m_graphBuilder);
			DsError.ThrowExceptionForHR(hr);

			previewWindow = m_graphBuilder as IVideoWindow;
			m_mediaCtrl = m_graphBuilder as IMediaControl;

			hr = m_graphBuilder.AddFilter(capFilter, "Video Capture Device");
			DsError.ThrowExceptionForHR(hr);

			hr = m_graphBuilder.AddFilter(audioCapFilter, "Audio Capture Device");
			DsError.ThrowExceptionForHR(hr);

			if(this.audioEncoder != null)
				hr = m_graphBuilder.AddFilter(audioEncoder,"Audio Codec");
			DsError.ThrowExceptionForHR(hr);

			if(this.videoEncoder != null)
				hr = m_graphBuilder.AddFilter(videoEncoder,"Video Codec");
			DsError.ThrowExceptionForHR(hr);

			hr = m_graphBuilder.AddFilter(smartTee,"Smart Tee");
			DsError.ThrowExceptionForHR(hr);

			hr = m_graphBuilder.AddFilter(audioPlayer, "Audio Player");
			DsError.ThrowExceptionForHR(hr);

			Guid subType = MediaSubType.Avi;
			// A new mux and file writer for m_tmpfile are created in the new graph and replace the
			// references held so far.
			hr = capGraph.SetOutputFileName(ref subType, this.m_tmpfile, ref aviMuxer, out fileSinkFilter);
			DsError.ThrowExceptionForHR(hr);
			fileWriter = (IBaseFilter)fileSinkFilter;
		}

		/// <summary>
		/// method to set the windows properties and owners.
		/// </summary>
		protected virtual void SetWindowOptions()
		{
			// Owner comes from the m_Owner field through setOutput's counterpart setOwner.
			setOwner(this.m_Owner);
		}
		
		/// <summary>
		/// Method to restore the old owner and owner properties.
		/// </summary>
		protected void restoreWindowOptions()
		{	
			if (previewWindow != null)
			{
				// Values come from the fields saved in breakGraphConnections; before the first
				// break they still hold their defaults.
				previewWindow.put_Caption(caption);
				previewWindow.put_Top(posy);
				previewWindow.put_Left(posx);
				previewWindow.put_Height(height);
				previewWindow.put_Width(width);
				previewWindow.put_WindowStyle(style);
				previewWindow.put_Owner(owner);
			}
		}

		protected override void SetVideoQuality(IBaseFilter capGraph, VideoProfile quality)
		{
			// The parameter capGraph hides the field of the same name; the filter passed in is
			// queried for IConfigAsfWriter.
			IConfigAsfWriter config = capGraph as IConfigAsfWriter;
			// Only acts while not recording; the graph is stopped around
			// ConfigureFilterUsingProfileGuid and then run again.
			if(!this.m_bRunning)
			{
				DsError.ThrowExceptionForHR(asfWriter.Run(0));
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				DsError.ThrowExceptionForHR(config.ConfigureFilterUsingProfileGuid(quality.Guid));
				DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
				DsError.ThrowExceptionForHR(asfWriter.Pause());
			}
		}

		protected override void DoAnet(IBaseFilter asfWriter)
		{
			// The finally block releases the advanced writer interface even when SetLiveSource
			// throws.
			IWMWriterAdvanced advanced = GetWriterAdvanced(asfWriter);
			try
			{
				WMError.ThrowExceptionForHR(advanced.SetLiveSource(true));
			}
			finally
			{
				if(advanced != null)
				{
					DsCom.ReleaseComObject(advanced);
					advanced = null;
				}
			}
		}

		/// <summary>
		/// Close all interfaces
		/// </summary>
		protected override void CloseInterfaces()
		{
			// Stop the graph
			try
			{
				// A failing Stop is ignored, so that the releases below still happen.
				if (m_mediaCtrl != null)
				{
					m_mediaCtrl.Stop();
					m_mediaCtrl = null;
					m_bRunning = false;
				}
			} 
			catch(Exception )
			{}

			if (m_graphBuilder != null)
			{
				DsCom.ReleaseComObject(m_graphBuilder);
				m_graphBuilder = null;
			}

			if (capFilter != null)
			{
				DsCom.ReleaseComObject(capFilter);
				capFilter = null;
			}
			if (audioCapFilter != null)
			{
				DsCom.ReleaseComObject(audioCapFilter);
				audioCapFilter = null;
			}
			if (asfWriter != null)
			{
				DsCom.ReleaseComObject(asfWriter);
				asfWriter = null;
			}

			if (capGraph != null)
			{
				DsCom.ReleaseComObject(capGraph);
				capGraph = null;
			}
		}

		/// <summary>
		/// Each field starts at a default and is replaced only when its element exists and parses.
		/// A missing element makes the XmlNodeList indexer return null, and a non-numeric one makes
		/// Int32.Parse throw; both are caught. Example: &lt;Channel&gt;abc&lt;/Channel&gt; leaves
		/// channel at 1.
		/// </summary>
		protected override StreamConfigs LoadSettings(string file)
		{
			StreamConfigs retval;
			retval.videodevice = 0;
			retval.audiodevice = 0;
			retval.channel = 1;
			retval.countrycode = 1;
			retval.currentaudioinputconnector = "";
			retval.currentvideoinputconnector = "";
			retval.currenttvformat = 0;
			retval.currentvideoprofile = "";
			retval.tunertype = 0;
			retval.audiocodec = 0;
			retval.videocodec = 0;

			XmlDocument doc = new XmlDocument();
			// Load throws on a missing or malformed file; that is the one failure that reaches the
			// caller.
			doc.Load(file);

			XmlNodeList videodevice = doc.GetElementsByTagName("VideoDevice");
			XmlNodeList audiodevice = doc.GetElementsByTagName("AudioDevice");
			XmlNodeList channel = doc.GetElementsByTagName("Channel");
			XmlNodeList countrycode = doc.GetElementsByTagName("CountryCode");
			XmlNodeList currentaudioinputconnector = doc.GetElementsByTagName("CurrentAudioInputConnector");
			XmlNodeList currentvideoinputconnector = doc.GetElementsByTagName("CurrentVideoInputConnector");
			XmlNodeList currenttvformat = doc.GetElementsByTagName("CurrentTVFormat");
			XmlNodeList currentvideoprofile = doc.GetElementsByTagName("CurrentVideoProfile");
			XmlNodeList tunertype = doc.GetElementsByTagName("TunerType");
			XmlNodeList audiocodec = doc.GetElementsByTagName("AudioCodec");
			XmlNodeList videocodec = doc.GetElementsByTagName("VideoCodec");

			try
			{
				retval.videodevice = Int32.Parse(videodevice[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.audiodevice = Int32.Parse(audiodevice[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.channel = Int32.Parse(channel[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.countrycode = Int32.Parse(countrycode[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.currentaudioinputconnector = currentaudioinputconnector[0].InnerText;
			} 
			catch (Exception ) {}
			try
			{
				retval.currentvideoinputconnector = currentvideoinputconnector[0].InnerText;
			} 
			catch (Exception ) {}
			try
			{
				retval.currenttvformat = Int32.Parse(currenttvformat[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.currentvideoprofile = currentvideoprofile[0].InnerText;
			} 
			catch (Exception ) {}
			try
			{
				retval.tunertype = Int32.Parse(tunertype[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.audiocodec = Int32.Parse(audiocodec[0].InnerText);
			} 
			catch (Exception ) {}
			try
			{
				retval.videocodec = Int32.Parse(videocodec[0].InnerText);
			} 
			catch (Exception ) {}
			// The window position is not saved to the file, so -1 marks it as unknown.
			retval.window_x = retval.window_y = -1;
			return retval;
		}

		#endregion

		/// <summary>
		/// All Videocodecs registered with the system
		/// </summary>
		static public ArrayList AllVideoCodecs
		{
			get
			{
				// Each read calls getFiltersByCategory again and returns a new list, so callers
				// that index into it twice may see two different lists.
				return VideoCapture.getFiltersByCategory(FilterCategory.VideoCompressorCategory);
			}
		}
		/// <summary>
		/// All Audiocodecs registered with the system
		/// </summary>
		static public ArrayList AllAudioCodecs
		{
			get
			{
				return VideoCapture.getFiltersByCategory(FilterCategory.AudioCompressorCategory);
			}
		}
		/// <summary>
		/// The currently configured video codec
		/// </summary>
		public AVCodec CurrentVideoCodec
		{
			get
			{
				return this.videoCodec;
			}
		}
		/// <summary>
		/// the currently configured audio codec
		/// </summary>
		public AVCodec CurrentAudioCodec
		{
			get
			{
				return this.audioCodec;
			}
		}

		/// <summary>
		/// Not supported in this version.
		/// </summary>
		public override VideoProfile CurrentVideoProfile
		{
			// The setter discards the value and the getter returns null.
			get	{ return null; }
			set {}
		}
	}
}
