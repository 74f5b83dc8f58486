/*
 * Builds a settings dialog that lets the user choose capture devices, input connectors, a video
 * quality profile, a TV format and tuner settings, and writes each choice straight into the
 * Streamer held by a StreamerContainer. The parameterless constructor builds its own streamer from
 * the settings file and offers a test stream. The other constructor edits a streamer supplied by
 * the caller and hides the stream controls. InitDevs fills the device combos first, and
 * InitProperties then fills the check lists from the streamer, with the inside_selected flag
 * suppressing handler work while lists are changed in code. Changing a device tears down the
 * streamer and builds a new one before the lists are refilled.
 */
using System;
using System.Diagnostics;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using DShowNET;

namespace AsfStream
{
	public class StreamSettingsForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Video connectors in the same order as the rows of lbx_InputConnectors, so a row index
		/// selects the connector.
		/// </summary>
		private ArrayList connectors;
		/// <summary>
		/// Audio connectors in the same order as the rows of lbx_inputconnectors2.
		/// </summary>
		private ArrayList connectors2;
		private StreamerContainer          streamerContainer;

		/// <summary>
		/// Set by btn_start_Click; it locks the quality list, enables the URL link and makes Close
		/// stop the stream.
		/// </summary>
		private bool streaming=false; //tells us if we are streaming or not. we actually need this!
		/// <summary>
		/// Re-entrancy guard: while true, selection handlers return at once, so rows checked or
		/// unchecked in code and combo indices set in code do not feed back into the streamer.
		/// </summary>
		private bool inside_selected=false;
		private bool ownStreamer=false; //the form made its container itself, so no one else can release the streamer
		/// <summary>
		/// TV formats in row order of lbx_tvformat; used to map a row index to a format and a
		/// format back to its row.
		/// </summary>
		private ArrayList m_tvformat;
		int video_device;
		int audio_device;
		private System.Windows.Forms.GroupBox grp_streamurl;
		private System.Windows.Forms.LinkLabel lbl_streamurl;
		private System.Windows.Forms.GroupBox grp_streamcontrol;
		private System.Windows.Forms.Button btn_start;
		private System.Windows.Forms.Button btn_videopin;
		private System.Windows.Forms.Button btn_showvideocapture;
		private System.Windows.Forms.Button btn_audiocapture;
		private System.Windows.Forms.Button btn_tuner;
		private System.Windows.Forms.CheckedListBox lbx_InputConnectors;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.CheckedListBox lbx_inputconnectors2;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.CheckedListBox lbx_quality;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.CheckedListBox lbx_tvformat;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox txt_country;
		private System.Windows.Forms.TextBox txt_channel;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.ComboBox cmb_inputtype;
		private System.Windows.Forms.Button btn_close;
		private System.Windows.Forms.Button btn_save;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.ComboBox cmb_videodev;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.ComboBox cmb_audiodev;
		private System.Windows.Forms.Button btn_default;
		private System.Windows.Forms.Timer timer1;

		// Video capture.
		private ArrayList videodevs;
		private ArrayList audiodevs;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		
		/// <summary>
		/// If no devices are found, every control is disabled and the constructor returns before
		/// InitProperties. streamerContainer then stays null and ownStreamer stays false, so
		/// Dispose skips the streamer.
		/// </summary>
		public StreamSettingsForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			if(!InitDevs()){			
				lbx_tvformat.Enabled = false;
				txt_country.Text = "";
				txt_country.Enabled = false;
				txt_channel.Text = "";
				txt_channel.Enabled = false;
				cmb_inputtype.Enabled = false;
				lbx_InputConnectors.Enabled = false;
				lbx_inputconnectors2.Enabled=false;
				lbx_quality.Enabled = false;
				lbx_tvformat.Enabled = false;
				cmb_videodev.Enabled = false;
				cmb_audiodev.Enabled = false;
				btn_audiocapture.Enabled = false;
				btn_default.Enabled = false;
				btn_save.Enabled = false;
				btn_showvideocapture.Enabled=false;
				btn_start.Enabled = false;
				btn_tuner.Enabled = false;
				btn_videopin.Enabled = false;
				MessageBox.Show(null, "No streaming devices found!", "Error");
				return;
			}
			else
				InitProperties();

			// ensure, that this window is always visible even when the wizard window comes up

			this.TopMost=true;
			// The form starts TopMost; timer1 clears it after one 250 ms tick.
			timer1.Enabled=true;
		}

		/// <summary>
		/// Constructor for the property form.
		/// </summary>
		/// <param name="streamer">The streamer that contains the stream you want to modify.</param>
		public StreamSettingsForm(StreamerContainer streamer)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// The caller's container is kept, and ownStreamer stays false, so Dispose leaves this
			// streamer running.
			this.streamerContainer = streamer;

			InitDevs();
			InitProperties();

			// No video capture device selection in this form. We are using the already existing streamer.
			cmb_videodev.Enabled = false;

			// Hide the stream buttons, to avoid confusion
			btn_start.Visible = false;
			// The URL group is hidden here because btn_start, which would show it, is hidden too.
			grp_streamurl.Visible = false;

			// disable the quality profile
			if(this.streamerContainer.Streamer.IsStreaming)
				this.lbx_quality.Enabled=false;

			// ensure, that this window is always visible even when another form is active
			//e.g. a menu

			this.TopMost=true;
			timer1.Enabled=true;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
				// The form's own streamer ends its stream and releases its graph with the form,
				// however the form was closed.
				if (ownStreamer && streamerContainer.Streamer != null)
				{
					// Close runs before Dispose, matching the teardown order used when devices are
					// switched.
					streamerContainer.Streamer.Close();
					streamerContainer.Streamer.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.grp_streamurl = new System.Windows.Forms.GroupBox();
			this.lbl_streamurl = new System.Windows.Forms.LinkLabel();
			this.grp_streamcontrol = new System.Windows.Forms.GroupBox();
			this.btn_tuner = new System.Windows.Forms.Button();
			this.btn_audiocapture = new System.Windows.Forms.Button();
			this.btn_showvideocapture = new System.Windows.Forms.Button();
			this.btn_videopin = new System.Windows.Forms.Button();
			this.btn_default = new System.Windows.Forms.Button();
			this.btn_save = new System.Windows.Forms.Button();
			this.btn_close = new System.Windows.Forms.Button();
			this.btn_start = new System.Windows.Forms.Button();
			this.lbx_InputConnectors = new System.Windows.Forms.CheckedListBox();
			this.label1 = new System.Windows.Forms.Label();
			this.lbx_inputconnectors2 = new System.Windows.Forms.CheckedListBox();
			this.label2 = new System.Windows.Forms.Label();
			this.lbx_quality = new System.Windows.Forms.CheckedListBox();
			this.label3 = new System.Windows.Forms.Label();
			this.lbx_tvformat = new System.Windows.Forms.CheckedListBox();
			this.label4 = new System.Windows.Forms.Label();
			this.txt_country = new System.Windows.Forms.TextBox();
			this.txt_channel = new System.Windows.Forms.TextBox();
			this.label5 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.cmb_inputtype = new System.Windows.Forms.ComboBox();
			this.label8 = new System.Windows.Forms.Label();
			this.cmb_videodev = new System.Windows.Forms.ComboBox();
			this.label9 = new System.Windows.Forms.Label();
			this.cmb_audiodev = new System.Windows.Forms.ComboBox();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.grp_streamurl.SuspendLayout();
			this.grp_streamcontrol.SuspendLayout();
			this.SuspendLayout();
			// 
			// grp_streamurl
			// 
			this.grp_streamurl.Controls.AddRange(new System.Windows.Forms.Control[] {
																						this.lbl_streamurl});
			this.grp_streamurl.Location = new System.Drawing.Point(8, 328);
			this.grp_streamurl.Name = "grp_streamurl";
			this.grp_streamurl.Size = new System.Drawing.Size(408, 64);
			this.grp_streamurl.TabIndex = 0;
			this.grp_streamurl.TabStop = false;
			this.grp_streamurl.Text = "Stream URL";
			this.grp_streamurl.Visible = false;
			// 
			// lbl_streamurl
			// 
			this.lbl_streamurl.Cursor = System.Windows.Forms.Cursors.Hand;
			this.lbl_streamurl.Location = new System.Drawing.Point(8, 16);
			this.lbl_streamurl.Name = "lbl_streamurl";
			this.lbl_streamurl.Size = new System.Drawing.Size(392, 40);
			this.lbl_streamurl.TabIndex = 0;
			// Mono draws a LinkLabel's text only when it is aligned top left.
			this.lbl_streamurl.TextAlign = System.Drawing.ContentAlignment.TopLeft;
			this.lbl_streamurl.Visible = false;
			this.lbl_streamurl.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lbl_streamurl_LinkClicked);
			// 
			// grp_streamcontrol
			// 
			this.grp_streamcontrol.Controls.AddRange(new System.Windows.Forms.Control[] {
																							this.btn_tuner,
																							this.btn_audiocapture,
																							this.btn_showvideocapture,
																							this.btn_videopin});
			this.grp_streamcontrol.Location = new System.Drawing.Point(8, 240);
			this.grp_streamcontrol.Name = "grp_streamcontrol";
			this.grp_streamcontrol.Size = new System.Drawing.Size(408, 80);
			this.grp_streamcontrol.TabIndex = 1;
			this.grp_streamcontrol.TabStop = false;
			this.grp_streamcontrol.Text = "Advanced Settings";
			// 
			// btn_tuner
			// 
			this.btn_tuner.Location = new System.Drawing.Point(184, 24);
			this.btn_tuner.Name = "btn_tuner";
			this.btn_tuner.Size = new System.Drawing.Size(80, 40);
			this.btn_tuner.TabIndex = 4;
			this.btn_tuner.Text = "Show Video Tuner";
			this.btn_tuner.Click += new System.EventHandler(this.btn_tuner_Click);
			// 
			// btn_audiocapture
			// 
			this.btn_audiocapture.Location = new System.Drawing.Point(320, 24);
			this.btn_audiocapture.Name = "btn_audiocapture";
			this.btn_audiocapture.Size = new System.Drawing.Size(80, 40);
			this.btn_audiocapture.TabIndex = 3;
			this.btn_audiocapture.Text = "Show Audio Capture Dlg";
			this.btn_audiocapture.Click += new System.EventHandler(this.btn_audiocapture_Click);
			// 
			// btn_showvideocapture
			// 
			this.btn_showvideocapture.Location = new System.Drawing.Point(96, 24);
			this.btn_showvideocapture.Name = "btn_showvideocapture";
			this.btn_showvideocapture.Size = new System.Drawing.Size(80, 40);
			this.btn_showvideocapture.TabIndex = 2;
			this.btn_showvideocapture.Text = "Show Video Capture Dlg";
			this.btn_showvideocapture.Click += new System.EventHandler(this.btn_showvideocapture_Click);
			// 
			// btn_videopin
			// 
			this.btn_videopin.Location = new System.Drawing.Point(8, 24);
			this.btn_videopin.Name = "btn_videopin";
			this.btn_videopin.Size = new System.Drawing.Size(80, 40);
			this.btn_videopin.TabIndex = 1;
			this.btn_videopin.Text = "Show Video Pin Dialog";
			this.btn_videopin.Click += new System.EventHandler(this.btn_videopin_Click);
			// 
			// btn_default
			// 
			this.btn_default.Location = new System.Drawing.Point(16, 408);
			this.btn_default.Name = "btn_default";
			this.btn_default.Size = new System.Drawing.Size(80, 40);
			this.btn_default.TabIndex = 7;
			this.btn_default.Text = "Restore Defaults";
			this.btn_default.Click += new System.EventHandler(this.btn_default_Click);
			// 
			// btn_save
			// 
			this.btn_save.Location = new System.Drawing.Point(240, 408);
			this.btn_save.Name = "btn_save";
			this.btn_save.Size = new System.Drawing.Size(80, 40);
			this.btn_save.TabIndex = 6;
			this.btn_save.Text = "Save Settings";
			this.btn_save.Click += new System.EventHandler(this.btn_save_Click);
			// 
			// btn_close
			// 
			this.btn_close.Location = new System.Drawing.Point(328, 408);
			this.btn_close.Name = "btn_close";
			this.btn_close.Size = new System.Drawing.Size(80, 40);
			this.btn_close.TabIndex = 5;
			this.btn_close.Text = "Close";
			this.btn_close.Click += new System.EventHandler(this.btn_close_Click);
			// 
			// btn_start
			// 
			this.btn_start.Location = new System.Drawing.Point(104, 408);
			this.btn_start.Name = "btn_start";
			this.btn_start.Size = new System.Drawing.Size(80, 40);
			this.btn_start.TabIndex = 0;
			this.btn_start.Text = "Test Stream";
			this.btn_start.Click += new System.EventHandler(this.btn_start_Click);
			// 
			// lbx_InputConnectors
			// 
			this.lbx_InputConnectors.CheckOnClick = true;
			this.lbx_InputConnectors.ImeMode = System.Windows.Forms.ImeMode.Off;
			this.lbx_InputConnectors.Location = new System.Drawing.Point(8, 160);
			this.lbx_InputConnectors.Name = "lbx_InputConnectors";
			this.lbx_InputConnectors.Size = new System.Drawing.Size(96, 64);
			this.lbx_InputConnectors.TabIndex = 0;
			this.lbx_InputConnectors.SelectedIndexChanged += new System.EventHandler(this.lbx_InputConnectors_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 144);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(96, 16);
			this.label1.TabIndex = 1;
			this.label1.Text = "Video Connector";
			// 
			// lbx_inputconnectors2
			// 
			this.lbx_inputconnectors2.CheckOnClick = true;
			this.lbx_inputconnectors2.Location = new System.Drawing.Point(112, 160);
			this.lbx_inputconnectors2.Name = "lbx_inputconnectors2";
			this.lbx_inputconnectors2.Size = new System.Drawing.Size(96, 64);
			this.lbx_inputconnectors2.TabIndex = 2;
			this.lbx_inputconnectors2.SelectedIndexChanged += new System.EventHandler(this.lbx_inputconnectors2_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(112, 144);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(96, 16);
			this.label2.TabIndex = 3;
			this.label2.Text = "Audio Connector";
			// 
			// lbx_quality
			// 
			this.lbx_quality.CheckOnClick = true;
			this.lbx_quality.Location = new System.Drawing.Point(8, 80);
			this.lbx_quality.Name = "lbx_quality";
			this.lbx_quality.Size = new System.Drawing.Size(408, 49);
			this.lbx_quality.TabIndex = 4;
			this.lbx_quality.SelectedIndexChanged += new System.EventHandler(this.lbx_quality_SelectedIndexChanged);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(8, 64);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(200, 16);
			this.label3.TabIndex = 5;
			this.label3.Text = "Video Output Quality";
			// 
			// lbx_tvformat
			// 
			this.lbx_tvformat.CheckOnClick = true;
			this.lbx_tvformat.Location = new System.Drawing.Point(216, 160);
			this.lbx_tvformat.Name = "lbx_tvformat";
			this.lbx_tvformat.Size = new System.Drawing.Size(96, 64);
			this.lbx_tvformat.TabIndex = 6;
			this.lbx_tvformat.SelectedIndexChanged += new System.EventHandler(this.lbx_tvformat_SelectedIndexChanged);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(216, 144);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(96, 16);
			this.label4.TabIndex = 7;
			this.label4.Text = "TV Format";
			// 
			// txt_country
			// 
			this.txt_country.Location = new System.Drawing.Point(320, 160);
			this.txt_country.MaxLength = 5;
			this.txt_country.Name = "txt_country";
			this.txt_country.Size = new System.Drawing.Size(40, 20);
			this.txt_country.TabIndex = 11;
			this.txt_country.Text = "";
			this.txt_country.WordWrap = false;
			this.txt_country.TextChanged += new System.EventHandler(this.txt_country_TextChanged);
			// 
			// txt_channel
			// 
			this.txt_channel.Location = new System.Drawing.Point(368, 160);
			this.txt_channel.MaxLength = 5;
			this.txt_channel.Name = "txt_channel";
			this.txt_channel.Size = new System.Drawing.Size(48, 20);
			this.txt_channel.TabIndex = 12;
			this.txt_channel.Text = "";
			this.txt_channel.TextChanged += new System.EventHandler(this.txt_channel_TextChanged);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(320, 144);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(40, 16);
			this.label5.TabIndex = 13;
			this.label5.Text = "Code";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(368, 144);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(48, 16);
			this.label6.TabIndex = 14;
			this.label6.Text = "Chan";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(320, 184);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(96, 24);
			this.label7.TabIndex = 15;
			this.label7.Text = "Tuner Input Type";
			// 
			// cmb_inputtype
			// 
			this.cmb_inputtype.Items.AddRange(new object[] {
															   "Cable",
															   "Antenna"});
			this.cmb_inputtype.Location = new System.Drawing.Point(320, 200);
			this.cmb_inputtype.Name = "cmb_inputtype";
			this.cmb_inputtype.Size = new System.Drawing.Size(96, 21);
			this.cmb_inputtype.TabIndex = 16;
			this.cmb_inputtype.SelectedIndexChanged += new System.EventHandler(this.cmb_inputtype_SelectedIndexChanged);
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(8, 8);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(192, 16);
			this.label8.TabIndex = 17;
			this.label8.Text = "Video Device";
			// 
			// cmb_videodev
			// 
			this.cmb_videodev.Location = new System.Drawing.Point(8, 24);
			this.cmb_videodev.Name = "cmb_videodev";
			this.cmb_videodev.Size = new System.Drawing.Size(192, 21);
			this.cmb_videodev.TabIndex = 18;
			this.cmb_videodev.Text = "comboBox1";
			this.cmb_videodev.SelectedIndexChanged += new System.EventHandler(this.cmb_videodev_SelectedIndexChanged);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(224, 8);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(192, 16);
			this.label9.TabIndex = 19;
			this.label9.Text = "Audio Device";
			// 
			// cmb_audiodev
			// 
			this.cmb_audiodev.Location = new System.Drawing.Point(224, 24);
			this.cmb_audiodev.Name = "cmb_audiodev";
			this.cmb_audiodev.Size = new System.Drawing.Size(192, 21);
			this.cmb_audiodev.TabIndex = 20;
			this.cmb_audiodev.Text = "comboBox1";
			this.cmb_audiodev.SelectedIndexChanged += new System.EventHandler(this.cmb_audiodev_SelectedIndexChanged);
			// 
			// timer1
			// 
			this.timer1.Interval = 250;
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// StreamSettingsForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(424, 462);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.cmb_audiodev,
																		  this.label9,
																		  this.cmb_videodev,
																		  this.label8,
																		  this.cmb_inputtype,
																		  this.label7,
																		  this.label6,
																		  this.label5,
																		  this.txt_channel,
																		  this.txt_country,
																		  this.label4,
																		  this.lbx_tvformat,
																		  this.label3,
																		  this.lbx_quality,
																		  this.label2,
																		  this.lbx_inputconnectors2,
																		  this.grp_streamcontrol,
																		  this.grp_streamurl,
																		  this.lbx_InputConnectors,
																		  this.label1,
																		  this.btn_close,
																		  this.btn_save,
																		  this.btn_default,
																		  this.btn_start});
			this.Name = "StreamSettingsForm";
			this.Text = "Stream Config";
			this.grp_streamurl.ResumeLayout(false);
			this.grp_streamcontrol.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region InitFunctions
		/// <summary>
		/// Device names go into the combos in list order, so a combo index also indexes videodevs
		/// or audiodevs. The method returns false before adding anything if either list is empty.
		/// </summary>
		private bool InitDevs()
		{
			videodevs = VideoCapture.VideoDevices;
			audiodevs = VideoCapture.AudioDevices;
			if(videodevs.Count == 0 || audiodevs.Count == 0)
			{
				return false;
			}
			foreach(AVDevice d in videodevs)
			{
				cmb_videodev.Items.Add(d.Name);
			}
			foreach(AVDevice ad in audiodevs)
			{
				cmb_audiodev.Items.Add(ad.Name);
			}
			return true;
		}
		/// <summary>
		/// Initializes most of the property boxes on the property form.
		/// </summary>
		public void InitProperties()
		{
			// Set before any SelectedIndex or Items change below, because those raise the
			// SelectedIndexChanged handlers; the device combo handlers would otherwise rebuild the
			// streamer during its own initialisation.
			inside_selected = true;

			// Callers must clear the check lists before calling, since rows are only ever added
			// here and would otherwise be duplicated.
			if(this.streamerContainer == null)
			{
				// No container means standalone use: the form builds the streamer from the
				// settings file and marks it as its own for Dispose.
				this.streamerContainer = new StreamerContainer(new Streamer(".\\streamsetting.xml"));
				ownStreamer = true;
			}
			else if(this.streamerContainer.Streamer == null)
			{
				// A container without a streamer gets one, but ownStreamer is not set, so the
				// container's owner stays responsible for it.
				this.streamerContainer.Streamer = new Streamer(".\\streamsetting.xml");
			}

			// The index is saved in the field and also moves the combo; the combo's handler exits
			// because inside_selected is true.
			cmb_videodev.SelectedIndex = video_device = this.streamerContainer.Streamer.CurrentVideoDevice;
			cmb_audiodev.SelectedIndex = audio_device = this.streamerContainer.Streamer.CurrentAudioDevice;
			this.connectors = this.streamerContainer.Streamer.AllVideoInputConnectors;
			foreach(VideoInputConnector conn in this.connectors)
			{
				string name = conn.Name;
				// The matching connector object from the fresh list is written back as the current
				// connector.
				if(conn.Equals(streamerContainer.Streamer.CurrentVideoInputConnector))
				{
					this.lbx_InputConnectors.Items.Add(name, true);
					this.streamerContainer.Streamer.CurrentVideoInputConnector = conn;
				}
				else
					this.lbx_InputConnectors.Items.Add(name, false);
			}
			// With no connectors the list is disabled and left empty.
			if(this.connectors.Count < 1)
			{
				this.lbx_InputConnectors.Enabled=false;
				this.lbx_InputConnectors.Items.Clear();
			}
			else
				this.lbx_InputConnectors.Enabled = true;
			// Add the audio devices
			this.connectors2 = streamerContainer.Streamer.AllAudioInputConnectors;
			foreach(AudioInputConnector conn in this.connectors2)
			{
				string name = conn.Name;
				// Audio connectors are matched by Name, not by Equals as the video connectors are.
				if(name == streamerContainer.Streamer.CurrentAudioInputConnector.Name)
					this.lbx_inputconnectors2.Items.Add(name, true);
				else
					this.lbx_inputconnectors2.Items.Add(name, false);
			}
			if(this.connectors2.Count < 1)
			{
				this.lbx_inputconnectors2.Enabled=false;
				this.lbx_inputconnectors2.Items.Clear();
			}
			else
				this.lbx_inputconnectors2.Enabled = true;
			// Rows follow VideoProfiles.AllProfiles order, for example "desc (640x480)", so
			// lbx_quality_SelectedIndexChanged can index AllProfiles with the row number.
			foreach(VideoProfile vp in VideoProfiles.AllProfiles)
			{
				string pf = vp.Description+" ("+vp.Resolution.Width+"x"+vp.Resolution.Height+")";
				if(vp.Guid.Equals(streamerContainer.Streamer.CurrentVideoProfile.Guid))
					this.lbx_quality.Items.Add(pf, true);
				else
					this.lbx_quality.Items.Add(pf, false);
			}
			// Tv Tuner stuff.
			// This stuff catches exceptions because so many cards will not have a
			// tv tuner. People with tv tuners may have a lot of these options.
			try
			{
				// Any exception in this block disables only the country, channel and input-type
				// controls; TV format rows added before the throw stay in the list.
				foreach(TVFormat tvf in this.streamerContainer.Streamer.AllTVFormats)
				{
					string t = tvf.ToString();
					if(tvf.Equals(streamerContainer.Streamer.CurrentTVFormat))
					{
						lbx_tvformat.Items.Add(t, true);
					}
					else
						lbx_tvformat.Items.Add(t, false);
				}
				// Stored after the rows are built so the handlers can map a row index to a
				// TVFormat.
				this.m_tvformat = streamerContainer.Streamer.AllTVFormats;
				if(this.m_tvformat.Count < 1)
				{
					lbx_tvformat.Enabled = false;
					lbx_tvformat.Items.Clear();
				}
				else
					lbx_tvformat.Enabled = true;
				// Country code
				string cc = this.streamerContainer.Streamer.CountryCode.ToString();
				txt_country.Text = cc;
				// A value of -1 is treated as unavailable: the box is blanked and disabled.
				if(this.streamerContainer.Streamer.CountryCode == -1)
				{
					txt_country.Text = "";
					txt_country.Enabled = false;
				}
				else
					txt_country.Enabled = true;
				string ch = this.streamerContainer.Streamer.Channel.ToString();
				txt_channel.Text = ch;
				if(this.streamerContainer.Streamer.Channel == -1)
				{
					txt_channel.Text = "";
					txt_channel.Enabled = false;
				}
				else
					txt_channel.Enabled = true;
				// The enum value doubles as the combo index: 0 is Cable and 1 is Antenna,
				// following the item order. For other values the SelectedIndex setter throws, and
				// the catch below disables the tuner controls.
				int it = (int)this.streamerContainer.Streamer.TunerType;
				cmb_inputtype.SelectedIndex = it;
				if(it != 1 && it != 0)
					cmb_inputtype.Enabled = false;
				else
					cmb_inputtype.Enabled = true;
			}
			catch(System.Exception)
			{
				txt_country.Text = "";
				txt_country.Enabled = false;
				txt_channel.Text = "";
				txt_channel.Enabled = false;
				cmb_inputtype.Enabled = false;
			}
			// Cleared only at the end, so the handlers stay inert for the whole refill.
			inside_selected = false;
		}
		#endregion InitFunctions

		#region Events
		/// <summary>
		/// Toggles a test stream. While it runs, the label shows GetMmsURLIP and the quality list
		/// is disabled so the profile cannot change mid-stream.
		/// </summary>
		private void btn_start_Click(object sender, System.EventArgs e)
		{
			if(!this.streaming)
			{
				this.streamerContainer.Streamer.Start();
				this.btn_start.Text = "Stop Stream";
				this.lbl_streamurl.Text = this.streamerContainer.Streamer.GetMmsURLIP();
				this.grp_streamurl.Visible = true;
				this.lbl_streamurl.Visible = true;
				this.lbl_streamurl.LinkVisited = false;
				this.streaming = true;
				this.lbx_quality.Enabled=false;
			}
			else
			{
				this.streamerContainer.Streamer.Stop();
				this.btn_start.Text = "Test Stream";
				this.grp_streamurl.Visible = false;
				this.lbl_streamurl.Visible = false;
				this.streaming = false;
				this.lbx_quality.Enabled=true;
			}
		}

		/// <summary>
		/// After the dialog the TV format may differ, so every row is unchecked and the current
		/// format's row is rechecked. If IndexOf returns -1, SetItemChecked throws and the empty
		/// catch swallows it.
		/// </summary>
		private void btn_showvideocapture_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.streamerContainer.Streamer.ShowVideoInputCapture();
				for(int i=0;i<this.lbx_tvformat.Items.Count;i++)
				{
					this.lbx_tvformat.SetItemChecked(i, false);
				}
				// The rows are in the order of m_tvformat.
				this.lbx_tvformat.SetItemChecked(this.m_tvformat.IndexOf(this.streamerContainer.Streamer.CurrentTVFormat), true);
			}
			catch(System.Exception)
			{
			}
		}

		private void btn_videopin_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.streamerContainer.Streamer.ShowVideoInputPin();
			}
			catch(System.Exception)
			{
			}
		}

		private void btn_audiocapture_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.streamerContainer.Streamer.ShowAudioInputCapture();
			}
			catch(System.Exception)
			{
			}
		}

		/// <summary>
		/// Clicks are ignored unless streaming. The player is launched with GetMmsURL, not the IP
		/// form shown in the label.
		/// </summary>
		private void lbl_streamurl_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			if(!this.streaming)
				return;
			this.lbl_streamurl.LinkVisited = true;
			System.Diagnostics.Process.Start(@"C:\Program Files\Windows Media Player\wmplayer.exe", this.streamerContainer.Streamer.GetMmsURL());
		}

		/// <summary>
		/// Same re-sync of the TV format rows as after the video capture dialog.
		/// </summary>
		private void btn_tuner_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.streamerContainer.Streamer.ShowTuner();
				for(int i=0;i<this.lbx_tvformat.Items.Count;i++)
				{
					this.lbx_tvformat.SetItemChecked(i, false);
				}
				this.lbx_tvformat.SetItemChecked(this.m_tvformat.IndexOf(this.streamerContainer.Streamer.CurrentTVFormat), true);
			}
			catch(System.Exception)
			{
			}
		}

		/// <summary>
		/// Makes the check list act like radio buttons. The clicked row keeps its check, all others
		/// are cleared, and the connector at that index becomes current. SelectedIndex is read
		/// before the guard check.
		/// </summary>
		private void lbx_InputConnectors_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int sel = lbx_InputConnectors.SelectedIndex;
			if(inside_selected)
				return;
			inside_selected=true;
			for(int i=0;i<lbx_InputConnectors.Items.Count;i++)
			{
				if(i != sel)
				{
					lbx_InputConnectors.SetItemCheckState(i, CheckState.Unchecked);
				}
			}
			streamerContainer.Streamer.CurrentVideoInputConnector = connectors[sel] as VideoInputConnector;
			inside_selected=false;
		}

		/// <summary>
		/// Same single-choice handling for audio connectors, mapped through connectors2.
		/// </summary>
		private void lbx_inputconnectors2_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int sel = lbx_inputconnectors2.SelectedIndex;
			if(inside_selected)
				return;
			inside_selected = true;

			for(int i=0;i<lbx_inputconnectors2.Items.Count;i++)
			{
				if(i != sel)
				{
					lbx_inputconnectors2.SetItemCheckState(i, CheckState.Unchecked);
				}
			}
			streamerContainer.Streamer.CurrentAudioInputConnector = connectors2[sel] as AudioInputConnector;
			inside_selected = false;
		}

		/// <summary>
		/// While streaming, the clicked row is unchecked at once and the profile is left unchanged.
		/// This test comes before the inside_selected guard.
		/// </summary>
		private void lbx_quality_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int sel = lbx_quality.SelectedIndex;
			if(this.streaming)
			{
				lbx_quality.SetItemCheckState(sel, CheckState.Unchecked);
				return;
			}
			if(inside_selected)
				return;
			inside_selected = true;

			for(int i=0;i<lbx_quality.Items.Count;i++)
			{
				if(i != sel)
				{
					lbx_quality.SetItemCheckState(i, CheckState.Unchecked);
				}
			}
			streamerContainer.Streamer.CurrentVideoProfile = VideoProfiles.AllProfiles[sel] as VideoProfile;
			inside_selected = false;
		}

		/// <summary>
		/// Single-choice handling for TV formats, mapped through m_tvformat.
		/// </summary>
		private void lbx_tvformat_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int sel = lbx_tvformat.SelectedIndex;
			if(inside_selected)
				return;
			inside_selected = true;

			for(int i=0;i<lbx_tvformat.Items.Count;i++)
			{
				if(i != sel)
				{
					lbx_tvformat.SetItemCheckState(i, CheckState.Unchecked);
				}
			}
			streamerContainer.Streamer.CurrentTVFormat = this.m_tvformat[sel] as TVFormat;
			inside_selected = false;
		}

		/// <summary>
		/// Empty text is skipped, and text that is not a base-10 integer (for example "12a") throws
		/// and is swallowed, so the streamer keeps the last valid code.
		/// </summary>
		private void txt_country_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				if(this.txt_country.Text.Length > 0)
				{
					int cc = Convert.ToInt32(this.txt_country.Text, 10);
					streamerContainer.Streamer.CountryCode = cc;
				}
			}
			catch(System.Exception)
			{
			}
		}

		/// <summary>
		/// Same parsing rules as the country code; for example "7" sets channel 7 and "" changes
		/// nothing.
		/// </summary>
		private void txt_channel_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				if(this.txt_channel.Text.Length > 0)
				{
					int chan = Convert.ToInt32(this.txt_channel.Text, 10);
					streamerContainer.Streamer.Channel = chan;
				}
			}
			catch(System.Exception)
			{
			}
		}

		/// <summary>
		/// Combo index 0 or 1 is cast straight to the tuner input type.
		/// </summary>
		private void cmb_inputtype_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			streamerContainer.Streamer.TunerType = (ETunerInputType)this.cmb_inputtype.SelectedIndex;
		}

		/// <summary>
		/// A running test stream is stopped first; Dispose then releases the streamer if the form
		/// owns it.
		/// </summary>
		private void btn_close_Click(object sender, System.EventArgs e)
		{
			if(streaming)
				streamerContainer.Streamer.Stop();
			Close();
		}

		private void btn_save_Click(object sender, System.EventArgs e)
		{
			streamerContainer.Streamer.SaveSettings();
		}

		/// <summary>
		/// Rebuilds the streamer for the new device. Its current settings and settings-file path
		/// are kept, the old graph is stopped, closed and disposed, and both device IDs are taken
		/// from the combos by index into the device lists. The lists are then cleared and refilled.
		/// </summary>
		private void cmb_videodev_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(inside_selected)
				return;
			inside_selected = true;
			// The whole capture setup needs to be redone when you switch video capture devices
			// most of this only happens for cards who have changeable AV options.
			if(streamerContainer.Streamer != null)
			{
				StreamConfigs str_cfg = streamerContainer.Streamer.GetSettings();
				string settingsFile = streamerContainer.Streamer.SettingsFile;
				streamerContainer.Streamer.Stop();
				streamerContainer.Streamer.Close();
				streamerContainer.Streamer.Dispose();
				// The container is cleared so no handler can reach the disposed streamer before
				// the new one is assigned.
				streamerContainer.Streamer = null;
				str_cfg.audiodevice = ((AVDevice)audiodevs[cmb_audiodev.SelectedIndex]).ID;
				str_cfg.videodevice = ((AVDevice)videodevs[cmb_videodev.SelectedIndex]).ID;
				streamerContainer.Streamer = new Streamer(str_cfg);
				// The new streamer is built from a config object, so the file path is copied
				// across to keep Save writing to the same file.
				streamerContainer.Streamer.SettingsFile = settingsFile;
				this.lbx_InputConnectors.Items.Clear();
				this.lbx_inputconnectors2.Items.Clear();
				this.lbx_quality.Items.Clear();
				this.lbx_tvformat.Items.Clear();
				// InitProperties resets inside_selected to false when it returns; the assignment
				// below repeats that.
				this.InitProperties();
			}
			inside_selected = false;
		}

		/// <summary>
		/// Rebuilds the streamer as for a video device change, but replaces only the audio device
		/// ID and refills only the audio connector list; the other lists keep their rows.
		/// </summary>
		private void cmb_audiodev_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(inside_selected)
				return;
			inside_selected = true;
			// We have to rebuild the video capture to change audio devices.
			if(streamerContainer.Streamer != null)
			{
				StreamConfigs str_cfg = streamerContainer.Streamer.GetSettings();
				string settingsFile = streamerContainer.Streamer.SettingsFile;
				streamerContainer.Streamer.Stop();
				streamerContainer.Streamer.Close();
				streamerContainer.Streamer.Dispose();
				streamerContainer.Streamer = null;
				str_cfg.audiodevice = ((AVDevice)audiodevs[cmb_audiodev.SelectedIndex]).ID;
				streamerContainer.Streamer = new Streamer(str_cfg);
				streamerContainer.Streamer.SettingsFile = settingsFile;
				// Update the audio input connectors
				this.connectors2 = streamerContainer.Streamer.AllAudioInputConnectors;
				int i = 0;
				lbx_inputconnectors2.Items.Clear();
				foreach(AudioInputConnector conn in this.connectors2)
				{
					string name = conn.Name;
					if(name == streamerContainer.Streamer.CurrentAudioInputConnector.Name)
						this.lbx_inputconnectors2.Items.Add(name, true);
					else
						this.lbx_inputconnectors2.Items.Add(name, false);
					i++;
				}
				lbx_inputconnectors2.Enabled = true;
			}
			inside_selected = false;
		}

		/// <summary>
		/// Replaces the streamer with one built from the selected video combo index and 0 rather
		/// than from saved settings, keeping the settings-file path. There is no inside_selected
		/// guard here; InitProperties sets the flag itself.
		/// </summary>
		private void btn_default_Click(object sender, System.EventArgs e)
		{
			if(streamerContainer.Streamer != null)
			{
				string settingsFile = streamerContainer.Streamer.SettingsFile;
				streamerContainer.Streamer.Stop();
				streamerContainer.Streamer.Close();
				streamerContainer.Streamer.Dispose();
				streamerContainer.Streamer = null;
				streamerContainer.Streamer = new Streamer(this.cmb_videodev.SelectedIndex, 0);
				streamerContainer.Streamer.SettingsFile = settingsFile;
				this.lbx_InputConnectors.Items.Clear();
				this.lbx_inputconnectors2.Items.Clear();
				this.lbx_quality.Items.Clear();
				this.lbx_tvformat.Items.Clear();
				InitProperties();
			}
		}
		#endregion //events

		/// <summary>
		/// One-shot: drops TopMost and stops the timer, so other windows can cover the form after
		/// the first 250 ms.
		/// </summary>
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			this.TopMost=false;
			timer1.Enabled=false;
		}
	}
}
