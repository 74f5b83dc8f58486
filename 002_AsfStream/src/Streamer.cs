using System;
using System.Windows.Forms;

using System.Runtime.InteropServices;
using WindowsMediaLib;
using DShowNET;
using System.IO;
using Microsoft.Win32;
using DShowNET.Device;
using DShowNET.Helper;

namespace AsfStream
{
	/// <summary>
	/// This is a wrapper for the dshow video capture code.
	/// It grabs video from the capture device of your choice
	/// and where the video goes is determined by values you set.
	/// </summary>
	public class Streamer:VideoCapture, IDisposable
	{
		#region Streamer-specific Properties

		public bool IsStreaming{get{return m_bRunning;}}

		#endregion

		/// <summary>
		/// The NetSink object we use
		/// </summary>
		protected IWMWriterNetworkSink m_pNetSink=null;
		/// <summary>
		/// The port to use when the server is started
		/// </summary>
		protected int PortNum=8080;
		/// <summary>
		/// The maximum number of clients to accept when the server is started
		/// </summary>
		protected int MaxClients=30;

		#region Constructors

		/// <summary>
		/// The default constructor. Does no setup.
		/// </summary>
		public Streamer()
		{
		} 

		/// <summary>
		/// Overrides the default constructor. Sets the properties here after
		/// creating the object
		/// </summary>
		/// <param name="szFileName">The settings file to load</param>
		/// <param name="videodev">The video device to use. Overrides what is specified in the settings file</param>
		/// <param name="port">The port number to use for local serving. Overrides what is specified in the settings</param>
		public Streamer(string szFileName, int videodev, int port)
		{
			// A temporary file is created for every instance, even when the graph only streams;
			// Dispose deletes it.
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;
			m_settingsFile=szFileName;

			StreamConfigs configs;
			try
			{
				m_settingsFile=szFileName;
				configs=LoadSettings(szFileName);
			}
			catch(Exception)
			{
				// If the settings file cannot be read, the graph is still built from the given
				// video device, audio device 0 and the given port, and every optional setting
				// below is skipped.
				Init(videodev,0,tmpFile,0,port);
				return;
			}

			//make sure we use the videodev and port we were given
			configs.videodevice=videodev;
			// The port argument always wins over the file, so PortNum is set before Init and again
			// inside Init when port is nonzero.
			PortNum=port;

			Init(configs.videodevice,configs.audiodevice,tmpFile,0,port);

			//The following lines aren't critical to the operation of the object,
			//so any we can't set we don't worry about

			try
			{
				// A value of -1 means the setting was never saved, so the device default is left
				// in place.
				if(configs.countrycode!=-1)
				{
					CountryCode=configs.countrycode;
				}
			}
			catch(Exception)
			{
			}

			// Each optional setting sits in its own try block so one unsupported property cannot
			// stop the others from being applied.
			try
			{
				if(configs.channel!=-1)
				{
					Channel=configs.channel;
				}
			}
			catch(Exception)
			{
			}

			try
			{
				// Connectors are matched by name; with no match the current connector stays
				// unchanged, and with duplicate names the last match wins.
				foreach(AudioInputConnector ai in AllAudioInputConnectors)
				{
					if(ai.Name==configs.currentaudioinputconnector)
					{
						CurrentAudioInputConnector=ai;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(VideoInputConnector vi in AllVideoInputConnectors)
				{
					if(vi.Name==configs.currentvideoinputconnector)
					{
						CurrentVideoInputConnector=vi;
					}
				}
			}
			catch(Exception)
			{
			}

			// Profiles are also matched by name, so a renamed or missing profile silently leaves
			// the default quality.
			try
			{
				foreach(VideoProfile vp in VideoProfiles.AllProfiles)
				{
					if(vp.Name==configs.currentvideoprofile)
					{
						CurrentVideoProfile=vp;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				CurrentTVFormat=new TVFormat(configs.currenttvformat);
			}
			catch(Exception)
			{
			}

			try
			{
				TunerType=(ETunerInputType)configs.tunertype;
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Sets up the object, using the settings from the specified file
		/// </summary>
		/// <param name="szFileName">The settings file to load the objects from</param>
		public Streamer(string szFileName)
		{
			// Passing 0 for maxClients and port to Init keeps the field defaults of 30 clients and
			// port 8080.
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;

			StreamConfigs configs;
			try
			{
				m_settingsFile=szFileName;
				configs=LoadSettings(szFileName);
			}
			catch(Exception)
			{
				// On a settings load failure the first video and audio devices are used.
				Init(0,0,tmpFile,0,0);
				return;
			}

			Init(configs.videodevice,configs.audiodevice,tmpFile,0,0);

			//The following lines aren't critical to the operation of the object,
			//so any we can't set we don't worry about

			try
			{
				if(configs.countrycode!=-1)
				{
					CountryCode=configs.countrycode;
				}
			}
			catch(Exception)
			{
			}

			try
			{
				if(configs.channel!=-1)
				{
					Channel=configs.channel;
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(AudioInputConnector ai in AllAudioInputConnectors)
				{
					if(ai.Name==configs.currentaudioinputconnector)
					{
						CurrentAudioInputConnector=ai;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(VideoInputConnector vi in AllVideoInputConnectors)
				{
					if(vi.Name==configs.currentvideoinputconnector)
					{
						CurrentVideoInputConnector=vi;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(VideoProfile vp in VideoProfiles.AllProfiles)
				{
					if(vp.Name==configs.currentvideoprofile)
					{
						CurrentVideoProfile=vp;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				CurrentTVFormat=new TVFormat(configs.currenttvformat);
			}
			catch(Exception)
			{
			}

			try
			{
				TunerType=(ETunerInputType)configs.tunertype;
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Sets up the object using the settings from the specified object.
		/// </summary>
		/// <param name="configs">The settings to use</param>
		public Streamer(StreamConfigs configs)
		{
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;

			// Unlike the file-based constructors, this one has no catch around Init, so a device
			// or graph failure reaches the caller.
			Init(configs.videodevice,configs.audiodevice,tmpFile,0,0);

			//The following lines aren't critical to the operation of the object,
			//so any we can't set we don't worry about

			try
			{
				if(configs.countrycode!=-1)
				{
					CountryCode=configs.countrycode;
				}
			}
			catch(Exception)
			{
			}

			try
			{
				if(configs.channel!=-1)
				{
					Channel=configs.channel;
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(AudioInputConnector ai in AllAudioInputConnectors)
				{
					if(ai.Name==configs.currentaudioinputconnector)
					{
						CurrentAudioInputConnector=ai;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(VideoInputConnector vi in AllVideoInputConnectors)
				{
					if(vi.Name==configs.currentvideoinputconnector)
					{
						CurrentVideoInputConnector=vi;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				foreach(VideoProfile vp in VideoProfiles.AllProfiles)
				{
					if(vp.Name==configs.currentvideoprofile)
					{
						CurrentVideoProfile=vp;
					}
				}
			}
			catch(Exception)
			{
			}

			try
			{
				CurrentTVFormat=new TVFormat(configs.currenttvformat);
			}
			catch(Exception)
			{
			}

			try
			{
				TunerType=(ETunerInputType)configs.tunertype;
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Sets up the object, using the specified devices and no settings to load from.
		/// The other settings will be left defaulted.
		/// </summary>
		/// <param name="iVideoDeviceNum">The video device index</param>
		/// <param name="iAudioDeviceNum">The audio device index</param>
		public Streamer(int iVideoDeviceNum,int iAudioDeviceNum)
		{
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;

			Init(iVideoDeviceNum,iAudioDeviceNum,tmpFile,0,0);
		}

		/// <summary>
		/// Like the Init method, does the setup work for this object
		/// </summary>
		/// <param name="iVideoDeviceNum"></param>
		/// <param name="iAudioDeviceNum"></param>
		/// <param name="maxClients"></param>
		/// <param name="listenPort"></param>
		public Streamer(int iVideoDeviceNum,int iAudioDeviceNum,int maxClients,int listenPort)
		{
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;

			Init(iVideoDeviceNum,iAudioDeviceNum,tmpFile,maxClients,listenPort);
		}

		/// <summary>
		/// Closes all the network sinks currently in use.
		/// In other words, stops the content from being streamed.
		/// </summary>
		public override void Close()
		{
			// Close only shuts the network sink; the graph keeps running until Stop or Dispose.
			try
			{
				m_pNetSink.Close();
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Stop the stream, delete all temporary files, close all open objects
		/// </summary>
		public override void Dispose()
		{
			try
			{
				// The graph is stopped and released first, so the writer has closed the temporary
				// file before it is deleted and a failed delete cannot skip CloseInterfaces.
				GC.SuppressFinalize(this);
				CloseInterfaces();
				if(m_tmpfile!=null) System.IO.File.Delete(m_tmpfile);
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// The destructor.  This should never actually be called.
		/// However, it is possible that it will be called if Dispose()
		/// throws an exception and is never called.  In that case,
		/// garbage collection still needs to take place.
		/// </summary>
		~Streamer()
		{
			// The finalizer reuses Dispose, which already swallows every exception, so it cannot
			// throw on the finalizer thread.
			Dispose();
		}

		#endregion


		#region Methods

		/// <summary>
		/// Specializes the do-all method init to set the class variables appropriately,
		/// then calls the base init method.
		/// </summary>
		/// <param name="iVideoDeviceNum">The index of the video device to capture from</param>
		/// <param name="iAudioDeviceNum">The index of the audio device to capture from</param>
		/// <param name="szFileName">If content is saved to disk, the file will be named this</param>
		/// <param name="maxClients">If content is streamed, then this is the maximum number of clients that may connect</param>
		public override void Init(int iVideoDeviceNum,int iAudioDeviceNum, string szFileName, int maxClients, int listenPort)
		{
			// Zero means keep the current value, so 0 can never be used to request zero clients or
			// port 0.
			if(maxClients!=0) MaxClients=maxClients;
			if(listenPort!=0) PortNum=listenPort;

			base.Init(iVideoDeviceNum,iAudioDeviceNum,szFileName,maxClients,listenPort);
		}

		//Get an mms:// url that may be used to access the stream
		public string GetMmsURL()
		{
			return "mms://"+System.Environment.MachineName+":"+PortNum;
		}

		//Get an http:// url that may be used to access the stream
		public string GetHttpURL()
		{
			return "http://"+System.Environment.MachineName+":"+PortNum;
		}

		//Get an mms:// url that may be used to access the stream.
		//Uses the IP address directly.
		public string GetMmsURLIP()
		{
			// The first address in the host entry is used; on a machine with several adapters or
			// IPv6 enabled it may not be the address viewers can reach.
			System.Net.IPHostEntry lH = System.Net.Dns.GetHostEntry( System.Environment.MachineName ) ;
			System.Net.IPAddress[] lA = lH.AddressList ;

			return "mms://"+lA[ 0 ].ToString()+":"+PortNum;
		}

		//Get an http:// url that may be used to access the stream
		//Uses the IP address directly
		public string GetHttpURLIP()
		{
			System.Net.IPHostEntry lH = System.Net.Dns.GetHostEntry( System.Environment.MachineName ) ;
			System.Net.IPAddress[] lA = lH.AddressList ;

			return "http://"+lA[ 0 ].ToString()+":"+PortNum;
		}

		public override bool Start()
		{
			// Returns false instead of throwing when already running, so repeated calls are
			// harmless.
			if (!m_bRunning)
			{
				DsError.ThrowExceptionForHR( m_mediaCtrl.Run( ) );
				m_bRunning=true;
				return true;
			}
			return false;
		}

		public override void Stop()
		{
			if (m_bRunning)
			{
				DsError.ThrowExceptionForHR( m_mediaCtrl.Stop( ) );
				// The graph is stopped before the writer filter so no samples reach a stopped
				// writer.
				DsError.ThrowExceptionForHR(  asfWriter.Stop( ) );

				m_bRunning = false;
			}
		}

		#endregion

		#region DirectShow Graph Control

		/// <summary>
		/// Graph order matters: filters are added, the writer is configured and its network sink
		/// opened before RenderStream connects the capture pins to it.
		/// </summary>
		protected override void SetupGraph(DsDevice video_dev, DsDevice audio_dev, string szFileName)
		{
			cur_video_dev=video_dev;

			m_graphBuilder=(IFilterGraph2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.FilterGraph, true));

			try 
			{
				// Get the Capture Graph Builder
				capGraph = (ICaptureGraphBuilder2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.CaptureGraphBuilder2, true));

				DsError.ThrowExceptionForHR(capGraph.SetFiltergraph((IGraphBuilder) m_graphBuilder));

				// Use the system device enumerator and class enumerator to find
				// a video capture/preview device, such as a desktop USB video camera.
				string strName;

				/*Setup the video capture device*/
				video_dev.Mon.GetDisplayName(null, null, out strName);
				capFilter = (IBaseFilter) DsCom.BindToMoniker(strName);
				DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter((IBaseFilter) capFilter, "Video Capture Device"));
				
				/*Setup the Audio capture device*/
				audio_dev.Mon.GetDisplayName(null,null,out strName);
				audioCapFilter = (IBaseFilter) DsCom.BindToMoniker(strName);
				DsError.ThrowExceptionForHR(m_graphBuilder.AddFilter((IBaseFilter) audioCapFilter, "Audio Capture Device"));
				
				/*Auto configure the video capture device*/
				AutoConfigVideoInput(capGraph, capFilter);

				/*Configure the output file*/
				asfWriter=ConfigAsf(capGraph,szFileName);

				//Configure anet server ports
				DoAnet(asfWriter);

				/*Set up the capture device*/
				DsGuid cat = (DsGuid) PinCategory.Capture;
				DsGuid med = (DsGuid) MediaType.Video;
				// Video and audio are both routed to the same writer, producing one combined
				// stream.
				DsError.ThrowExceptionForHR(capGraph.RenderStream(cat,med,capFilter, null,asfWriter));
				
				/*Set up the audio device*/
				med = (DsGuid) MediaType.Audio;
				DsError.ThrowExceptionForHR(capGraph.RenderStream(cat,med, audioCapFilter, null,asfWriter));

				m_mediaCtrl = m_graphBuilder as IMediaControl;
				graphGenerated=true;
			} 
			catch(Exception exept) 
			{
				// Partially created COM objects are released so a failed setup does not hold the
				// capture devices open.
				if (capFilter!=null) 
				{
					DsCom.ReleaseComObject(capFilter); 
					capFilter = null;
				}
				if (audioCapFilter!=null) 
				{
					DsCom.ReleaseComObject(audioCapFilter); 
					audioCapFilter = null;
				}
				if(asfWriter!=null)
				{
					DsCom.ReleaseComObject(asfWriter);
					asfWriter=null;
				}
				if(capGraph!=null)
				{
					DsCom.ReleaseComObject(capGraph);
					capGraph=null;
				}
				graphGenerated=false;
				// Rethrowing with throw exept resets the stack trace to this line.
				throw exept;
			}
		}

		/// <summary>
		/// Does all the work setting up a stream
		/// </summary>
		/// <param name="asfWriter">The asfwriter you'll be running through</param>
		protected override void DoAnet(IBaseFilter asfWriter)
		{
			// A local copy is needed because Open takes the port by reference and may change it.
			int port=PortNum;

			IWMWriterAdvanced advWr = GetWriterAdvanced(asfWriter);

			try
			{
				//Remove any existing sinks
				RemoveAllSinks( advWr );

				// 6. Enable the writer to act in real-time
				WMError.ThrowExceptionForHR( advWr.SetLiveSource( true ) );

				// 4. Create the network sink
				WMError.ThrowExceptionForHR( WMUtils.WMCreateWriterNetworkSink ( out m_pNetSink ) );

				// 5a. Configure the network sink

				// Set the server to use the basic security of HTTP.
				WMError.ThrowExceptionForHR( m_pNetSink.SetNetworkProtocol( NetProtocol.HTTP ) );

				// Allow a maximum of n clients to connect to this HTTP server at one time.
				WMError.ThrowExceptionForHR( m_pNetSink.SetMaximumClients( MaxClients ) );

				// 5b. Open the network sink to prepare it for use
				WMError.ThrowExceptionForHR( m_pNetSink.Open( ref port ) );

				// 5c. Add the sink to the writer's list of sinks
				WMError.ThrowExceptionForHR( advWr.AddSink( (IWMWriterSink)m_pNetSink ) );
			}
			finally
			{
				if( advWr != null )
				{
					// The advanced writer interface is released in finally whether or not the sink
					// setup succeeded.
					DsCom.ReleaseComObject( advWr ); advWr = null;
				}
			}
		}

		#endregion

		#region Misc

		protected override void CloseInterfaces()
		{
			try
			{
				if (m_mediaCtrl != null) 
				{
					m_mediaCtrl.Stop();
					m_mediaCtrl = null;
					m_bRunning=false;
				}
			}
			catch(Exception)
			{
			}
			// The sink reference is only dropped, not closed or released here.
			if(m_pNetSink!=null) m_pNetSink=null;
			if (m_graphBuilder != null) 
			{
				DsCom.ReleaseComObject(m_graphBuilder); m_graphBuilder = null;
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
			if(asfWriter!=null)
			{
				DsCom.ReleaseComObject(asfWriter);
				asfWriter=null;
			}
			if(capGraph!=null)
			{
				DsCom.ReleaseComObject(capGraph);
				capGraph=null;
			}
		}

		#endregion
	}
}
