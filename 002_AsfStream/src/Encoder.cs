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
	public class Encoder:VideoCapture, IDisposable
	{
		/// <summary>
		/// The preview filter
		/// </summary>
		protected IBaseFilter previewFilter;
		/// <summary>
		/// The filter that plays the captured audio
		/// </summary>
		protected IBaseFilter audioPlayer;
		/// <summary>
		/// The smart tee that splits the audio stream
		/// </summary>
		protected IBaseFilter smartTee;
		/// <summary>
		/// The window the video preview is shown in
		/// </summary>
		protected IVideoWindow previewWindow;
		/// <summary>
		/// Where we'll record the stream at when we're done.
		/// </summary>
		protected string m_saveFile;
		/// <summary>
		/// Do we overwrite the existing video when we're done
		/// </summary>
		protected bool overwritefile;


		/// <summary>
		/// The parent form that we're stored in. Only set if its required.
		/// </summary>
		protected System.Windows.Forms.Form m_Owner;

		#region Constructors

		/// <summary>
		/// The default constructor. Does no setup.
		/// </summary>
		public Encoder()
		{
		} 

		/// <summary>
		/// Sets up the object, using the settings file and overriding the settings in the file with the
		/// remaining parameters
		/// </summary>
		/// <param name="szFileName">The settings file to load</param>
		/// <param name="videodev">The video device to use</param>
		public Encoder(string szFileName, int videodev)
		{
			// A temporary file is always created; Stop later moves it to the chosen save file.
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;
			m_settingsFile=szFileName;

			StreamConfigs configs;
			try
			{
				configs=LoadSettings(szFileName);
				m_settingsFile=szFileName;
			}
			catch(Exception)
			{
				// If the settings cannot be loaded the given video device and the first audio
				// device are used.
				Init(videodev,0,tmpFile,0,0);
				return;
			}

			configs.videodevice=videodev;
			
			Init(configs.videodevice,configs.audiodevice,tmpFile,0,0);
			// Unlike Streamer, these settings are applied without a try block, so an unsupported
			// value throws out of the constructor after the graph is built.
			if(configs.countrycode!=-1)
			{
				CountryCode=configs.countrycode;
			}

			if(configs.channel!=-1)
			{
				Channel=configs.channel;
			}

			// With no matching name the current connector is kept; with duplicates the last match
			// wins.
			foreach(AudioInputConnector ai in AllAudioInputConnectors)
			{
				if(ai.Name==configs.currentaudioinputconnector)
				{
					CurrentAudioInputConnector=ai;
				}
			}

			foreach(VideoInputConnector vi in AllVideoInputConnectors)
			{
				if(vi.Name==configs.currentvideoinputconnector)
				{
					CurrentVideoInputConnector=vi;
				}
			}

			foreach(VideoProfile vp in VideoProfiles.AllProfiles)
			{
				if(vp.Name==configs.currentvideoprofile)
				{
					CurrentVideoProfile=vp;
				}
			}

			CurrentTVFormat=new TVFormat(configs.currenttvformat);
		}

		/// <summary>
		/// Sets up the object, using the settings from the specified file.
		/// </summary>
		/// <param name="szFileName">The file to pull the settings from</param>
		public Encoder(string szFileName)
		{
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
				Init(0,0,tmpFile,0,0);
				return;
			}

			Init(configs.videodevice,configs.audiodevice,tmpFile,0,0);
			if(configs.countrycode!=-1)
			{
				CountryCode=configs.countrycode;
			}

			if(configs.channel!=-1)
			{
				Channel=configs.channel;
			}

			foreach(AudioInputConnector ai in AllAudioInputConnectors)
			{
				if(ai.Name==configs.currentaudioinputconnector)
				{
					CurrentAudioInputConnector=ai;
				}
			}

			foreach(VideoInputConnector vi in AllVideoInputConnectors)
			{
				if(vi.Name==configs.currentvideoinputconnector)
				{
					CurrentVideoInputConnector=vi;
				}
			}

			foreach(VideoProfile vp in VideoProfiles.AllProfiles)
			{
				if(vp.Name==configs.currentvideoprofile)
				{
					CurrentVideoProfile=vp;
				}
			}

			CurrentTVFormat=new TVFormat(configs.currenttvformat);
		}

		/// <summary>
		/// Sets up the object, using the settings specified in the object given.
		/// </summary>
		/// <param name="configs">The settings to use</param>
		public Encoder(StreamConfigs configs)
		{
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;

			Init(configs.videodevice,configs.audiodevice,tmpFile,0,0);
			// The preview window is positioned from the saved coordinates; this relies on
			// SetupGraph having set previewWindow.
			previewWindow.put_Left(configs.window_x);
			previewWindow.put_Top(configs.window_y);

			// A value of -1 marks a setting that was never saved.
			if(configs.countrycode!=-1)
			{
				CountryCode=configs.countrycode;
			}

			if(configs.channel!=-1)
			{
				Channel=configs.channel;
			}

			foreach(AudioInputConnector ai in AllAudioInputConnectors)
			{
				if(ai.Name==configs.currentaudioinputconnector)
				{
					CurrentAudioInputConnector=ai;
				}
			}

			foreach(VideoInputConnector vi in AllVideoInputConnectors)
			{
				if(vi.Name==configs.currentvideoinputconnector)
				{
					CurrentVideoInputConnector=vi;
				}
			}

			foreach(VideoProfile vp in VideoProfiles.AllProfiles)
			{
				if(vp.Name==configs.currentvideoprofile)
				{
					CurrentVideoProfile=vp;
				}
			}

			CurrentTVFormat=new AsfStream.TVFormat(configs.currenttvformat);
		}

		/// <summary>
		/// Sets up the object using the specified devices and no settings to load from.
		/// The other settings will be left defaulted.
		/// </summary>
		/// <param name="iVideoDeviceNum">The video device index to use</param>
		/// <param name="iAudioDeviceNum">The audio device index to use</param>
		public Encoder(int iVideoDeviceNum,int iAudioDeviceNum)
		{
			string tmpFile=System.IO.Path.GetTempFileName();
			m_tmpfile=tmpFile;

			Init(iVideoDeviceNum,iAudioDeviceNum,tmpFile,0,0);
		}

		/// <summary>
		/// Stop the capture, delete all temporary files, close all objects
		/// </summary>
		public override void Dispose()
		{
			// Stopping the graph before releasing the preview window keeps the renderer from
			// drawing into a released window.
			try
			{
				//Release the preview window
				if(m_mediaCtrl!=null) DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				if(previewWindow!=null)
				{
					DsCom.ReleaseComObject(previewWindow); previewWindow = null;
				}
				// A failure at any step skips the rest, including CloseInterfaces; the temporary file
				// is deleted last, so a failed delete cannot.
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
		~Encoder()
		{
			// The finalizer reuses Dispose, which swallows every exception.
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
			// Client count and port are forced to 0 because this class only previews and records.
			base.Init(iVideoDeviceNum,iAudioDeviceNum,szFileName,0,0);
		}

		/// <summary>
		/// Like the other start method.
		/// This one will save to the file your specify right away,
		/// and overwrite it if you like.
		/// </summary>
		/// <param name="szSaveFileName">The file to save to</param>
		/// <param name="overWrite">Whether to overwrite the existing file, if any</param>
		/// <returns></returns>
		public virtual bool Start(string szSaveFileName, bool overWrite)
		{
			if (!m_bRunning)
			{
				// An existing file that may not be overwritten could never receive the recording.
				if(!overWrite && File.Exists(szSaveFileName))
				{
					return false;
				}
				// The writer is set running, then the graph is stopped and restarted so the writer
				// takes part in the new run and begins writing to the temporary file.
				DsError.ThrowExceptionForHR( asfWriter.Run(0) );
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				DsError.ThrowExceptionForHR( m_mediaCtrl.Run( ) );
				m_bRunning=true;
				// The target name is only remembered here; the file is moved into place by Stop.
				m_saveFile=szSaveFileName;
				overwritefile=overWrite;
				previewWindow.SetWindowForeground(0);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Initiates the capture process. You'll have to specify a save file later.
		/// </summary>
		/// <returns>True if the stream was created, false if not</returns>
		public override bool Start()
		{
			if (!m_bRunning)
			{
				DsError.ThrowExceptionForHR( asfWriter.Run(0) );
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				DsError.ThrowExceptionForHR( m_mediaCtrl.Run( ) );
				m_bRunning=true;
				previewWindow.SetWindowForeground(0);

				// The dialog runs after capture has begun, so recording time includes the time
				// spent choosing a file.
				SaveFileDialog dlog=new SaveFileDialog();
				dlog.Filter="Windows Media Files (*.wmv)|*.wmv";
				dlog.FilterIndex=1;

				if(dlog.ShowDialog()==DialogResult.OK)
				{
					m_saveFile=dlog.FileName;
					overwritefile=true;
					return true;
				}
				else
				{
					//Reset the streaming you just killed
					DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
					DsError.ThrowExceptionForHR( m_mediaCtrl.Run( ) );
					DsError.ThrowExceptionForHR( asfWriter.Pause() );

					m_bRunning=false;
					return false;
				}
			}
			return false;
		}

		public override void Stop()
		{
			if (m_bRunning)
			{
				// The graph must be stopped before the file is moved, because the writer holds the
				// temporary file open while running.
				DsError.ThrowExceptionForHR(  m_mediaCtrl.Stop( ) );

				//Rename and/or delete files
				if(overwritefile && File.Exists(m_saveFile))
				{
					File.Delete(m_saveFile);
				}
				if(!File.Exists(m_saveFile))
				{
					// Moving the temporary file means the next recording's writes and the Dispose
					// delete refer to a path that no longer exists until it is recreated.
					File.Move(m_tmpfile,m_saveFile);
				}

				// The graph is restarted with the writer paused so preview continues without
				// recording.
				DsError.ThrowExceptionForHR( m_mediaCtrl.Run() );
				DsError.ThrowExceptionForHR( asfWriter.Pause() );

				m_bRunning = false;
			}
		}

		/// <summary>
		/// Get the configs used for this videocapture object.
		/// </summary>
		/// <returns>The configs</returns>
		public override StreamConfigs GetSettings()
		{
			// Window coordinates are added only when a preview window exists, so a failed graph
			// leaves the base values.
			StreamConfigs ret=base.GetSettings();
			if(previewWindow!=null)
			{
				previewWindow.get_Left(out ret.window_x);
				previewWindow.get_Top(out ret.window_y);
			}
			return ret;
		}
		
		/// <summary>
		/// Set's the parent of the form the video is rendered in.
		/// This function can be used to changed the owner to null
		/// and save the preview window in this situation. This is because
		/// if you close the owner of a window and then destroy the window
		/// you will get an exception.
		/// </summary>
		/// <param name="owner">The form that the form will be placed in</param>
		public void setOwner(System.Windows.Forms.Form owner)
		{
            m_Owner = owner;

            //preview window properties
            previewWindow.put_Caption(cur_video_dev.Name);
            // previewWindow is used here before the null checks below, so a null window throws at
            // this point.
            previewWindow.put_Visible(1);

			if(m_Owner != null)
			{
                if(previewWindow != null)
                {
					// As a child window the preview sits inside the owner form's client area.
					previewWindow.put_WindowStyle(
						(int) (WindowStyle.Child | WindowStyle.ClipSiblings | WindowStyle.ClipChildren));
					previewWindow.put_Owner( m_Owner.Handle ); 
				}
			}
			else //Release window ownership (avoid exceptions on exit)
			{
				// Detaching the owner before the form closes avoids an exception when the window
				// is later destroyed.
				if(previewWindow != null)
				{
					previewWindow.put_WindowStyle(
						(int) WindowStyle.Caption);
					previewWindow.put_Owner(IntPtr.Zero); 
				}
			}
		}

		/// <summary>
		/// Sets the position of the upper left corner of the video window
		/// </summary>
		/// <param name="x">The window's x coordinate</param>
		/// <param name="y">The window's y coordinate</param>
		public void setVideoWindowPosition(int x, int y)
		{
			if( previewWindow != null )
			{
				previewWindow.put_Left( x );
				previewWindow.put_Top( y );
			}
		}

		/// <summary>
		/// Brings the video display window to the top
		/// </summary>
		public void bringVideoWindowForeground()
		{
			if( previewWindow != null )
			{
				previewWindow.SetWindowForeground(0);
			}
		}

		#endregion

		#region DirectShow Graph Control


		/// <summary>
		/// The audio is split by a tee so one branch goes to the writer and the other to the
		/// speakers.
		/// </summary>
		protected override void SetupGraph(DsDevice video_dev, DsDevice audio_dev, string szFileName)
		{
			cur_video_dev=video_dev;

			m_graphBuilder=(IFilterGraph2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.FilterGraph, true));

			try 
			{
				// Create Capture Graph Builder
				capGraph = (ICaptureGraphBuilder2) Activator.CreateInstance(DsCom.GetTypeFromCLSID(Clsid.CaptureGraphBuilder2, true));

				//Create audio player filter
				audioPlayer=(IBaseFilter) Activator.CreateInstance(DsCom.GetTypeFromCLSID(CLSID_AudioRender, true));

				//Create smart tee filter
				smartTee=(IBaseFilter) Activator.CreateInstance(DsCom.GetTypeFromCLSID(CLSID_TeeSink, true));

				int hr=capGraph.SetFiltergraph((IGraphBuilder) m_graphBuilder);
				DsError.ThrowExceptionForHR(hr);

				// Use the system device enumerator and class enumerator to find
				// a video capture/preview device, such as a desktop USB video camera.
				string strName;
				
				/*add the video capture device*/
				video_dev.Mon.GetDisplayName(null, null, out strName);
				capFilter = (IBaseFilter) DsCom.BindToMoniker(strName);
				hr = m_graphBuilder.AddFilter(capFilter, "Video Capture Device");
				DsError.ThrowExceptionForHR(hr);

				/*add the audio capture device*/
				audio_dev.Mon.GetDisplayName(null,null,out strName);
				audioCapFilter = (IBaseFilter) DsCom.BindToMoniker(strName);
				hr = m_graphBuilder.AddFilter(audioCapFilter, "Audio Capture Device");
				DsError.ThrowExceptionForHR(hr);
				
				AutoConfigVideoInput(capGraph, capFilter);

				//Configure the file or network writing filter
				asfWriter=ConfigAsf(capGraph,szFileName);

				//Configure anet server ports
				DoAnet(asfWriter);

				//Add the audio player filter to the graph
				hr= m_graphBuilder.AddFilter(audioPlayer, "Audio Player");
				DsError.ThrowExceptionForHR(hr);

				//Add the smart tee filter to the graph
				hr= m_graphBuilder.AddFilter(smartTee, "SmartTee");
				DsError.ThrowExceptionForHR(hr);

				DsGuid cat = null, med = null;
				
				//Render the audio capture stream
				cat = (DsGuid) PinCategory.Capture;
				med = (DsGuid) MediaType.Audio;
				// Audio capture is rendered into the tee first; the tee's outputs are connected to
				// the writer and player later.
				hr = capGraph.RenderStream(cat,med, audioCapFilter, null,smartTee);
				DsError.ThrowExceptionForHR(hr);

				/*Render the video capture stream*/

				/*This is a rendering style designed to create and file containing both
					stream types*/
				cat = (DsGuid) PinCategory.Capture;
				// Video rendering tries interleaved, then plain video, then no category or type,
				// and keeps the first that succeeds; only the last result is checked.
				med = (DsGuid)MediaType.Interleaved;
				hr=capGraph.RenderStream(cat,med,capFilter, null,asfWriter);

				/*This is a rendering style designed for video only captures*/
				if(hr<0)
				{
					cat = (DsGuid) PinCategory.Capture;
					med = (DsGuid)MediaType.Video;
					hr=capGraph.RenderStream(cat,med,capFilter, null,asfWriter);
				}

				/*This is a rendering style designed for video only captures with no
					category specified explicitly*/
				if(hr<0)
				{
					cat = null;
					med = null;
					hr=capGraph.RenderStream(cat,med,capFilter, null,asfWriter);
				}
				DsError.ThrowExceptionForHR(hr);
				
				/*Render the video preview stream*/

				/*This is a rendering style designed for avi video only captures*/
				cat = (DsGuid) PinCategory.Preview;
				med = (DsGuid)MediaType.Interleaved;
				hr=capGraph.RenderStream(cat,med,capFilter, null,null);

				/*This is a rendering style designed for video only captures*/
				if(hr<0)
				{
					cat = (DsGuid) PinCategory.Preview;
					med = (DsGuid)MediaType.Video;
					hr=capGraph.RenderStream(cat,med,capFilter, null,null);
				}

				/*This is a rendering style designed for WMV video only captures*/
				if(hr<0)
				{
					cat = (DsGuid) PinCategory.Preview;
					med = (DsGuid)MediaType.Stream;
					hr=capGraph.RenderStream(cat,med,capFilter, null,null);
				}

				/*This is a rendering style designed for video only captures with no
					media type specified explicitly*/
				if(hr<0)
				{
					cat = (DsGuid) PinCategory.Preview;
					med = null;
					hr=capGraph.RenderStream(cat,med,capFilter, null,null);
				}

				/*This is a rendering style designed for video only captures with no
					category specified explicitly*/
				if(hr<0)
				{
					cat = null;
					med = null;
					hr=capGraph.RenderStream(cat,med,capFilter, null,null);
				}
				 
				DsError.ThrowExceptionForHR(hr);

				//Connect the smart tee's output to the file or network writer
				hr= capGraph.RenderStream(null, null, smartTee,null, asfWriter);
				DsError.ThrowExceptionForHR(hr);

				//Connect the smart tee's output to the audio player
				hr= capGraph.RenderStream(null, null, smartTee,null, audioPlayer);
				DsError.ThrowExceptionForHR(hr);

				m_mediaCtrl = m_graphBuilder as IMediaControl;
				// The graph itself exposes the video window once a renderer is present.
				previewWindow=m_graphBuilder as IVideoWindow;

                //preview window properties
                previewWindow.put_Caption(video_dev.Name);
                previewWindow.put_Visible(1);

				//Start previewing video data
				hr=m_mediaCtrl.Run();

				DsError.ThrowExceptionForHR(hr);

				hr=asfWriter.Pause();
				DsError.ThrowExceptionForHR(hr);

				graphGenerated=true;
				previewWindow.put_WindowStyle((int) WindowStyle.Caption);
				previewWindow.SetWindowForeground(0);
			} 
			catch(Exception exept) 
			{
				// The audio player and tee are not released on failure; only the capture filters,
				// writer and builder are.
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
				throw exept;
			}
		}

		/// <summary>
		/// Changing the profile takes effect only while the graph is stopped, so this stops and
		/// restarts it, and does nothing while recording.
		/// </summary>
		protected override void SetVideoQuality(IBaseFilter capGraph, VideoProfile quality)
		{
			IConfigAsfWriter configAsf = capGraph as IConfigAsfWriter;

			//Because we are changing the write profile, Windows Media Encoder won't recognize it, so we have to pause and restart the graph,
			//changing the write profile in between.
			if(!m_bRunning)
			{
				// The writer is run before the stop so it is stopped along with the graph and
				// reconfigured cleanly.
				DsError.ThrowExceptionForHR(asfWriter.Run(0));
				DsError.ThrowExceptionForHR(m_mediaCtrl.Stop());
				DsError.ThrowExceptionForHR(configAsf.ConfigureFilterUsingProfileGuid(quality.Guid));
				DsError.ThrowExceptionForHR(m_mediaCtrl.Run());
				DsError.ThrowExceptionForHR(asfWriter.Pause());
			}
		}

		/// <summary>
		/// Sets the networksink up for preview mode
		/// </summary>
		/// <param name="asfWriter">The asfwriter you'll be running through</param>
		protected override void DoAnet( IBaseFilter asfWriter )
		{
			IWMWriterAdvanced advWr = GetWriterAdvanced(asfWriter);

			try
			{
				// 6. Enable the writer to act in real-time
				WMError.ThrowExceptionForHR( advWr.SetLiveSource( true ) );

			}
			finally
			{
				if( advWr != null )
				{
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

		#region Encoder Specific Properties
		public int WindowLeft
		{
			get
			{
				// Each window property returns -1 when there is no preview window, and setters are
				// ignored in that case.
				if(previewWindow==null) return -1;
				
				int rv=0;
				previewWindow.get_Left(out rv);
				return rv;
			}
			set
			{
				if(previewWindow==null) return;

				previewWindow.put_Left(value);
			}
		}

		public int WindowTop
		{
			get
			{
				if(previewWindow==null) return -1;
				
				int rv=0;
				previewWindow.get_Top(out rv);
				return rv;
			}
			set
			{
				if(previewWindow==null) return;

				previewWindow.put_Top(value);
			}
		}

		public int WindowWidth
		{
			get
			{
				if(previewWindow==null) return -1;
				
				int rv=0;
				previewWindow.get_Width(out rv);
				return rv;
			}
			set
			{
				if(previewWindow==null) return;

				previewWindow.put_Width(value);
			}
		}

		public int WindowHeight
		{
			get
			{
				if(previewWindow==null) return -1;
				
				int rv=0;
				previewWindow.get_Height(out rv);
				return rv;
			}
			set
			{
				if(previewWindow==null) return;

				previewWindow.put_Height(value);
			}
		}

		public bool IsEncoding{get{return m_bRunning;}}
		#endregion
	}
}
