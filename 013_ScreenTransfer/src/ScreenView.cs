using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Microsoft.DirectX.Direct3D;
using Input;

namespace ScreenTransfer {
	/// <summary>
	/// Panel that shows the remote screen scaled with aspect preserved, through a Direct3D device
	/// or a PictureBox fallback, and queues local input as INPUT records for the caller to drain
	/// with GetInputs().
	/// </summary>
	public class ScreenView : System.Windows.Forms.Panel {
		private bool mCanInvoke;

		/// <summary>
		/// reset the device
		/// no touchy
		/// </summary>
		private delegate void ResetDelegate();

		private delegate void delegateInitDirect3D();

		private List<INPUT> mListInputs;

		private Point mPrevPoint;

		private DateTime mPrevMoveTime;

		private bool mCapture;

		private System.Windows.Forms.ImageList imageList;

		private System.ComponentModel.IContainer components;

		private bool mTrace;

		private bool mD3DBadFail;

		private object syncDrawSurface;

		private bool mResetDevice;

		private Microsoft.DirectX.Direct3D.Device mDevice;

		private Microsoft.DirectX.Direct3D.Surface mBuffer;

		private Microsoft.DirectX.Direct3D.PresentParameters mPresentParams;

		private object syncDevice;

		private Size mOldViewSize;

		private Size mOldImageSize;

		private Size mImageSize;

		private Rectangle mRectRender;

		private PictureBox mPicBuffer;

		private Label mErrorLabel;

		private DateTime prevPicBoxDraw;

		private RawBitmap mImage;

		// see RenderSurface()
		private bool pauseRender;

		// public variable to store the cursor
		// bitmap for all screentranser windows
		public RawBitmap CursorBitmap;

		#region Constructor

		public ScreenView() {
			// log
			Logging.LogInformation("Screen_Client", "Screen view object initializing");

			// if the screen saver is active, kill it
			if (ScreenSaver.IsScreenSaverActive())
				ScreenSaver.KillScreenSaver();

			//////////////////////////////
			// Set basic shit

			this.ResizeRedraw = true;
			// Rendering starts paused and is enabled by the first SizeChanged with a non-empty
			// size.
			pauseRender = true;
			mCanInvoke = true;
			mListInputs = new List<INPUT>();

			// debug hooking events
			Logging.LogInformation("Screen_Client", "Hook window events");

			// hook up windows events
			this.LostFocus += new EventHandler(ScreenView_LostFocus);
			this.KeyDown += new KeyEventHandler(ScreenView_KeyDown);
			this.KeyUp += new KeyEventHandler(ScreenView_KeyUp);
			this.MouseClick += new MouseEventHandler(ScreenView_MouseClick);
			this.MouseMove += new MouseEventHandler(ScreenView_MouseMove);
			this.MouseDown += new MouseEventHandler(ScreenView_MouseDown);
			this.MouseUp += new MouseEventHandler(ScreenView_MouseUp);
			this.MouseWheel += new MouseEventHandler(ScreenView_MouseWheel);

			syncDrawSurface = new object();
			mOldImageSize = new Size(0, 0);
			mOldViewSize = new Size(0, 0);
			mRectRender = new Rectangle(0, 0, 0, 0);

			syncDevice = new object();

			mImage = null;

			mTrace = false;
			mCapture = false;
			mPrevMoveTime = DateTime.Now;
			mPrevPoint = new Point(0, 0);

			// Set background color
			this.BackColor = Color.Black;

			// load the form
			Logging.LogInformation("Screen_Client", "Initialize form controls");
			InitializeComponent();

			//////////////////////////
			// direct3d shit

			// set the image
			mBuffer = null;
			mD3DBadFail = false;
			mDevice = null;

			// init direct3d
			InitDirect3D();

			Logging.LogInformation("Screen_Client", "Create bitmap for cursor");
			CursorBitmap = new RawBitmap(
				new Bitmap(imageList.Images[0])
			);
		}

		// from ScreenView() and ResetDevice()
		private void InitDirect3D() {
			Logging.LogInformation("Screen_Client", "Initialize Direct3D");

			// set the image
			mBuffer = null;
			mPicBuffer = null;
			mErrorLabel = null;
			Rectangle rcDisplay = User32.GetPrimaryDisplayRect();			
			mPresentParams = new PresentParameters();
			mPresentParams.BackBufferFormat = Format.X8R8G8B8;
			mPresentParams.Windowed = true;
			mPresentParams.DeviceWindow = this;
			mPresentParams.SwapEffect = SwapEffect.Flip;
			// The back buffer is sized to the primary display, not the panel, so a later resize of
			// the panel does not force a reset; the stretch in RenderSurface scales into it.
			mPresentParams.BackBufferWidth = rcDisplay.Width;
			mPresentParams.BackBufferHeight = rcDisplay.Height;
			mPresentParams.PresentationInterval = PresentInterval.One;
			mPresentParams.PresentFlag = PresentFlag.Video;
			mResetDevice = false;

			// do it
			CreateFlags[] initFlags = 
			{ 
				CreateFlags.PureDevice | 
				CreateFlags.HardwareVertexProcessing |
				CreateFlags.MultiThreaded,

				CreateFlags.HardwareVertexProcessing |
				CreateFlags.MultiThreaded,
				CreateFlags.HardwareVertexProcessing,
				CreateFlags.SoftwareVertexProcessing |
				CreateFlags.MultiThreaded,
				CreateFlags.SoftwareVertexProcessing,
				CreateFlags.SoftwareVertexProcessing |
				CreateFlags.MultiThreaded,
				CreateFlags.SoftwareVertexProcessing,
				CreateFlags.SoftwareVertexProcessing |
				CreateFlags.MultiThreaded,
				CreateFlags.SoftwareVertexProcessing,
				CreateFlags.DisableDriverManagement | 
				CreateFlags.MultiThreaded,
				CreateFlags.DisableDriverManagement
			};

			DeviceType[] initTypes = 
			{ 
				DeviceType.Hardware,		
				DeviceType.Hardware,
				DeviceType.Hardware,
				DeviceType.Hardware,
				DeviceType.Hardware,		
				DeviceType.Software,
				DeviceType.Software,		
				DeviceType.Reference,
				DeviceType.Reference,
				DeviceType.Reference,
				DeviceType.Reference
			};			
			InitD3D(initFlags, initTypes, 3000);

			// Create device. If error loop and try again
			if (mD3DBadFail) {
				Logging.LogInformation("Screen_Client", "Could not open D3D device!");

				this.prevPicBoxDraw = DateTime.MinValue;
				this.mPicBuffer = new PictureBox();
				this.mPicBuffer.Anchor = (
					(AnchorStyles.Top |
					AnchorStyles.Bottom) |
					AnchorStyles.Left) |
					AnchorStyles.Right;
				this.mPicBuffer.BackColor = Color.Black;
				this.mPicBuffer.Location = new System.Drawing.Point(0, 0);
				this.mPicBuffer.Name = "mPicBuffer";
				this.mPicBuffer.Size = this.Size;
				this.mPicBuffer.SizeMode = PictureBoxSizeMode.Zoom;
				this.mPicBuffer.Paint += new PaintEventHandler(this.mPicBuffer_Paint);
				this.mPicBuffer.MouseMove += new MouseEventHandler(ScreenView_MouseMove);
				this.mPicBuffer.MouseDown += new MouseEventHandler(ScreenView_MouseDown);
				this.mPicBuffer.MouseUp += new MouseEventHandler(ScreenView_MouseUp);
				this.mPicBuffer.MouseClick += new MouseEventHandler(ScreenView_MouseClick);

				this.mErrorLabel = new Label();
				this.mErrorLabel.BackColor = Color.Black;
				this.mErrorLabel.ForeColor = Color.Red;
				this.mErrorLabel.Location = new System.Drawing.Point(10, 10);
				this.mErrorLabel.AutoSize = true;
				this.mErrorLabel.Anchor = (AnchorStyles.Top | AnchorStyles.Left);
				this.mErrorLabel.Font = new System.Drawing.Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold);
				this.mErrorLabel.Text = "Direct3D problem! Please update your display drivers and DirectX.";
				// The label stays hidden; mPicBuffer_Paint draws the same text itself.
				this.mErrorLabel.Visible = false;

				this.Controls.Add(this.mPicBuffer);
				this.Controls.Add(this.mErrorLabel);
				this.mErrorLabel.BringToFront();				
			}
			else {
				Logging.LogInformation("Screen_Client", "Hook D3D device events");
				mDevice.DeviceLost += new EventHandler(this.mDevice_DeviceLost);
				mDevice.DeviceResizing += new CancelEventHandler(this.mDevice_DeviceResizing);
			}
		}

		// from InitDirect3D()
		private void InitD3D(CreateFlags[] initFlags,
			DeviceType[] initTypes, int timeout) {

			// Starts as failed so that leaving the loop without any device created leaves the
			// fallback path on.
			mD3DBadFail = true;
			// Each pass tries every flag/type pair in order, most capable first; the first success
			// breaks out. Each failure costs 200 ms of the budget, so with 3000 the loop gives up
			// after about 15 failed attempts, partway through the second pass over the eleven
			// pairs.
			while (mD3DBadFail && timeout > 0) {
				for (int i = 0; i < initFlags.Length; i++) {
					try {
						// initFlags and initTypes are paired by index and must keep the same
						// length, or initTypes[i] throws outside the try.
						mDevice = new Device(0, initTypes[i] , this,
							initFlags[i], mPresentParams);
						mD3DBadFail = false;
					} catch (Exception) {
						timeout -= 200;
						Thread.Sleep(200);
						continue;
					}
					break;
				}
			}
		}

		// called from mPicBuffer_Paint() to handle text
		private void DrawText(System.Drawing.Graphics graphics, string text,
			System.Drawing.Font font, Color color, Point position) {
			// Drawn twice, shifted by one pixel in black first, so the red text reads as shadowed
			// on any image.
			graphics.DrawString(text, font,
				new SolidBrush(Color.Black), position.X + 1, position.Y + 1);
			graphics.DrawString(text, font,
				new SolidBrush(color), position.X, position.Y);
		}

		// called from InitDirect3D() if D3D init fails
		// handles direct3d error
		private void mPicBuffer_Paint(object sender, PaintEventArgs e) {
			DrawText(e.Graphics, "Direct3D problem! Please update your display drivers and DirectX.",
				mErrorLabel.Font, System.Drawing.Color.Red, new Point(10, 10));
		}

		// from InitDirect3D() to handle device errors
		private void mDevice_DeviceResizing(object sender, CancelEventArgs e) {
			// The automatic resize is cancelled and turned into a deferred reset, which
			// CheckDevice performs on the next render.
			e.Cancel = true;
			mPresentParams.BackBufferWidth = this.Size.Width;
			mPresentParams.BackBufferHeight = this.Size.Height;
			mResetDevice = true;
		}

		// from Dispose(), InitDirect3D() and ResetDevice()
		private void mDevice_DeviceLost(object sender, EventArgs e) {
			DisposeSurfaces();
		}

		#endregion

		#region Misc functions

		/// <summary>
		/// screen view disposing
		/// </summary>
		public delegate void delegateScreenViewDisposing();

		/// <summary>
		/// output surface
		/// no touchie
		/// </summary>
		private void DisposeSurfaces() {
			lock (syncDrawSurface) {
				if (mBuffer != null) {
					try {
						mBuffer.Dispose();
					} catch (System.Exception) { }
				}
				mBuffer = null;
			}
		}

		/// <summary>
		/// output surface
		/// no touchie
		/// </summary>
		private void CreateScreenSurface() {
			lock (syncDrawSurface) {
				Logging.LogInformation("Screen_Client", "Create offscreen plain surface");
				DisposeSurfaces();
				mBuffer = mDevice.CreateOffscreenPlainSurface(mImageSize.Width,
					mImageSize.Height, Format.X8R8G8B8, Pool.Default);
			}
		}

		/// <summary>
		/// no touchie
		/// </summary>
		public Size ImageSize {
			get {
				return mImageSize;
			}
			set {
				lock (syncDevice) {
					lock (syncDrawSurface) {
						mImageSize = value;
						mImage = null;
						DisposeSurfaces();
					}
				}
			}
		}

		#endregion

		#region Render functions

		/// <summary>
		/// used when resizing the direct 3d device
		/// does not touchie
		/// </summary>
		/// <param name="aView"></param>
		/// <param name="aImage"></param>
		/// <returns></returns>
		private Rectangle GetDrawRectangle(Size aView, Size aImage) {
			// Cached result for unchanged sizes; mRectRender is shared state, so this must only be
			// called under syncDevice as RenderSurface does.
			if (aView == mOldViewSize && aImage == mOldImageSize) {
				return mRectRender;
			}

			// determine the scaling of the image
			double scl_x = (double)aView.Width / (double)aView.Height;
			double scl_y = (double)aImage.Width / (double)aImage.Height;

			// View wider than image: full height, centred horizontally. Example: view 1920x1080,
			// image 1024x768 gives width 1440, X 240.
			if (scl_x > scl_y) {
				// letter box the left and right
				mRectRender.Y = 0;
				mRectRender.Height = aView.Height;
				mRectRender.Width = (int)(aView.Height * scl_y);
				mRectRender.X = (int)((aView.Width / 2.0) - (mRectRender.Width / 2.0));
				// Width and Height are turned into right and bottom edges here (240 + 1440 =
				// 1680), since StretchRectangle receives the rectangle as edges.
				mRectRender.Width += mRectRender.X;
			} else {
				// letter box the top and bottom
				mRectRender.X = 0;
				mRectRender.Width = aView.Width;
				mRectRender.Height = (int)(aView.Width * (1.0 / scl_y));
				mRectRender.Y = (int)((aView.Height / 2.0) - (mRectRender.Height / 2.0));
				mRectRender.Height += mRectRender.Y;
			}

			mOldViewSize = aView;
			mOldImageSize = aImage;
			return mRectRender;
		}

		/// <summary>
		/// from RenderSurface() if mResetDevice is true
		/// </summary>
		private void ResetDevice() {
			// Reset must run on the UI thread that owns the device window, so calls from the
			// render thread are marshalled; the caller holds syncDevice while waiting.
			if (this.InvokeRequired == true) {
				this.Invoke(new ResetDelegate(this.ResetDevice));
				return;
			}

			// log
			Logging.LogInformation("Screen_Client", "Reset device!");

			// reinit direct 3d (unload and create)
			mDevice_DeviceLost(null, null);
			mDevice.Reset(mPresentParams);

			// not resetting anymore
			mResetDevice = false;
		}

		/// <summary>
		/// get the suface to be drawn to
		/// </summary>
		/// <returns></returns>
		private Microsoft.DirectX.Direct3D.Surface GetDrawSurface() {
			Microsoft.DirectX.Direct3D.Surface buffer = null;
			lock (syncDrawSurface) {
				// called from Render(RawBitmap bmp)
				if (mBuffer == null) { // need to make a new buffer
					// A zero image size means nothing to draw yet; the null return makes Render
					// skip the copy through the exception path.
					if (mImageSize.Height == 0 || mImageSize.Width == 0) {
						return null;
					}

					// new, recreate it
					try {
						CreateScreenSurface();
					} catch (System.Exception) {
						Trace.WriteLine("ScreenView.Render(): Surface create failed");
						return null;
					}
				}

				// not null, draw it
				if (mBuffer != null) {
					buffer = mBuffer;
				}
			}
			return buffer;
		}

		/// <summary>
		/// called from Render(RawBitmap bmp) before running copy to surface/sending to RenderSurface() as well as RenderSurface()
		/// </summary>
		private void CheckDevice() {
			// Without a device there is nothing to check or reset.
			if (mD3DBadFail) {
				return;
			}

			int nResultCode;
			lock (syncDevice) {
				try {
					nResultCode = 0;
					// A reset already pending is not rechecked; the cooperative level is polled
					// because the device lost event is not always raised.
					if (!mResetDevice) {
						// OnDeviceLost is not invoked for ATI
						mDevice.CheckCooperativeLevel(out nResultCode);
						// -2005530519: device lost
						if (nResultCode == -2005530519) {
							mResetDevice = true;
						}
					}
				} catch (System.Exception eCheckCooperativeLevel) {
					Trace.WriteLine("ScreenView.Render(): CheckCooperativeLevel failed.");
					Trace.WriteLine("ScreenView.Render(): " + eCheckCooperativeLevel.Message
                        + ": " + eCheckCooperativeLevel.StackTrace);
				}

				try {
					if (mResetDevice) {
						ResetDevice();
					}
				} catch (System.Exception eReset) {
					Trace.WriteLine("ScreenView.Render(): Device reset failed");
					Trace.WriteLine("ScreenView.Render(): " + eReset.Message
						+ ": " + eReset.StackTrace);
					return;
				}
			}
		}

		/// <summary>
		/// Entry point for each received frame. Skipped while the panel is minimized; falls back to
		/// the PictureBox without a device; a null frame clears the screen to black.
		/// </summary>
		public void Render(RawBitmap bmp) {
			// if in stand-by, don't render
			if (pauseRender == true) {
				return;
			}

			if (mD3DBadFail) {
				RenderPictureBox(bmp);
				return;
			}

			// check required
			CheckDevice();

			// kill render target
			if (bmp == null) {
				mImage = null;
				RenderSurface(null);
				return;
			}

			// get the surface to draw on
			// profiler shows that plotting pixels takes more time than
			// getting an output surface
			Microsoft.DirectX.Direct3D.Surface drawSurface = null;
			// RS_RenderLoop, may throw? surface create failed?
			try {
				// Lock order is syncDevice then syncDrawSurface, the same as in ImageSize; taking
				// them the other way round elsewhere could deadlock.
				lock (syncDevice) {
					lock (syncDrawSurface) {
						// get output surface
						drawSurface = GetDrawSurface();

						// allocate memory for bitmap
						if (mImage == null ||
							mImage.Size != bmp.Size) {
							// mImage keeps a private copy of the last frame so OnPaint can redraw
							// it without the caller's bitmap.
							mImage = new RawBitmap(bmp.Width, bmp.Height, bmp.PixelFormat);
						}

						// copy data
						if (mImage != bmp) { // copy data from source
							BitmapTools.CopyBitmap(bmp, mImage);
						}

						// Copy the bitmap to the surface
						CopyBitmapToSurface(bmp, drawSurface);

						// Render the surface
						RenderSurface(drawSurface);
					}
				}
			}
			catch (DeviceLostException) {
				Trace.WriteLine("ScreenView.Render(): Device lost at viewport update");
			}
			catch (DeviceNotResetException) {
				Trace.WriteLine("ScreenView.Render(): Device is not reset");
			}
			catch (System.Exception eGeneral) {
				Trace.WriteLine("ScreenView.Render(): " + eGeneral.Message);
			}
		}

		private void CopyBitmapToSurface(RawBitmap bmp, Microsoft.DirectX.Direct3D.Surface buffer) {
			lock (buffer) {
				GraphicsStream gs = null;
				int pitch = 0;
				try {
					// Discard lets the driver hand back fresh memory since every row is rewritten
					// anyway.
					gs = buffer.LockRectangle(Microsoft.DirectX.Direct3D.LockFlags.Discard,
						out pitch);
				} catch (System.Exception) {
					Trace.WriteLine("ScreenView.Render(): Surface lock failed");
					return;
				}

				if (gs.InternalData == (System.IntPtr)0) {
					Trace.WriteLine("ScreenView.Render(): Surface has been lost");
					return;
				}

				try {
					unsafe {
						byte* ptrBuffer = (byte*)(void*)gs.InternalData;
						byte* ptrBitmap = (byte*)(void*)bmp.Scan0;
						// Rows are copied one at a time because the surface pitch and the bitmap
						// stride may differ; each row is Width*4 bytes, assuming 32 bits per pixel
						// to match X8R8G8B8. Pointers are cast through int, so addresses must fit
						// in 32 bits.
						for (int row = 0; row < bmp.Height; ++row) {
							Common.MemCpy((void*)((int)ptrBuffer + (row * pitch)),
								(void*)((int)ptrBitmap + (row * bmp.Stride)),
								bmp.Width * 4);
						}
					}
				} catch (System.Exception) {
					Trace.WriteLine("ScreenView.Render(): Render data copy failed");
					return;
				}
				buffer.UnlockRectangle();
			}
		}

		private void RenderSurface(Microsoft.DirectX.Direct3D.Surface buffer) {
			// if in stand-by, don't render
			if (pauseRender == true) return;

			// dump any errors
			lock (syncDevice) {
				try {
					// if screensave is active, kill it
					if (ScreenSaver.IsScreenSaverActive())
						ScreenSaver.KillScreenSaver();

					// Keeps the local display and system awake while frames arrive; Dispose clears
					// this with ES_CONTINUOUS.
					ScreenSaver.SetThreadExecutionState(ScreenSaver.EXECUTION_STATE.ES_DISPLAY_REQUIRED | ScreenSaver.EXECUTION_STATE.ES_SYSTEM_REQUIRED);

					// if the output is null, clear the screen
					if (buffer == null) {
						mDevice.BeginScene();
						mDevice.Clear(ClearFlags.Target, Color.Black, 0, 0);
						mDevice.EndScene();
						mDevice.Present();
						return;
					}

					// There are input, continue
					lock (buffer) {
						Rectangle src_rect = new Rectangle(0, 0,
							buffer.Description.Width, buffer.Description.Height);

						// Clear the backbuffer to black
						mDevice.BeginScene();
						mDevice.Clear(ClearFlags.Target, Color.Black, 0, 0);

						// get backbuffer details and calc draw rect			
						Microsoft.DirectX.Direct3D.Surface backBuffer = mDevice.GetBackBuffer(0, 0, 0);
						Rectangle dst_rect = GetDrawRectangle(
							new Size(backBuffer.Description.Width,
							backBuffer.Description.Height),
							new Size(src_rect.Width, src_rect.Height));

						// Stretch the image to the backbuffer
						mDevice.StretchRectangle(buffer, src_rect,
							backBuffer, dst_rect, TextureFilter.Linear);

						// Render
						mDevice.EndScene();
						mDevice.Present();
						// The back buffer reference is released on every frame so it does not hold
						// the device during Reset.
						backBuffer.Dispose();

					}
				}				
					catch (DeviceLostException) {
				System.Diagnostics.Trace.WriteLine("ScreenView.Render(): Device lost at viewport update");
				mResetDevice = true;
			}
				catch (DeviceNotResetException) {
				System.Diagnostics.Trace.WriteLine("ScreenView.Render(): Device is not reset");
				mResetDevice = true;
			}
				catch (System.Exception eGeneral)
				{
					System.Diagnostics.Trace.WriteLine("ScreenView.Render(): " + eGeneral.Message);
					// Any failure while presenting schedules a device reset on the next
					// CheckDevice.
					mResetDevice = true; // XXX DANGEROUS, but it does fix minimizing errors
				}
			}		
		}

		private void RenderPictureBox(RawBitmap bmp) {
			if (mPicBuffer == null) return;

			DateTime tnow = DateTime.Now;
			// The fallback redraws at most once per second, since converting to a Bitmap on each
			// frame is costly; a null frame clears the picture at once.
			if (bmp != null && (tnow - prevPicBoxDraw).TotalMilliseconds < 1000) {
				return; 
			}
			prevPicBoxDraw = tnow;

			mPicBuffer.Image = bmp == null ? null : bmp.ToBitmap();
			mPicBuffer.Refresh();
			mPicBuffer.Invalidate();
		}

		protected override void OnPaint(PaintEventArgs pe) {
			// can throw null ref on application exit
			if (System.Threading.Monitor.TryEnter(syncDevice) == false)
				return;
			try {
				if (mD3DBadFail) {
					base.OnPaint(pe);
					return;
				}
				if (mDevice == null) return;
			} catch (System.Exception) {
				// ok
			} finally {
				System.Threading.Monitor.Exit(syncDevice);
			}
			try {
				// Redraws the cached last frame; Render is called outside the lock above because
				// it takes syncDevice itself.
				Render(mImage);
			} catch (System.Exception) {
				// ok
			}
		}

		public PictureBoxSizeMode SizeMode {
			get {
				return PictureBoxSizeMode.Zoom;
			}

			set {
			}
		}

		/// <summary>
		/// Empty so the panel does not erase itself and flicker between presents.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs pevent) { }

		#endregion

		/// <summary>
		/// Marks the view as unusable and raises OnScreenViewDisposing; Dispose calls it before
		/// releasing the device.
		/// </summary>
		public void GetOut() {
			mCanInvoke = false;
			if (mScreenViewDisposing != null)
				mScreenViewDisposing();
		}

		/// <summary>
		/// calls when screen view disposing
		/// </summary>
		public event delegateScreenViewDisposing OnScreenViewDisposing {
			add {
				mScreenViewDisposing += value;
			}
			remove {
				mScreenViewDisposing -= value;
			}
		}

		private delegateScreenViewDisposing mScreenViewDisposing;

		protected override void Dispose(bool disposing) {
			Logging.LogInformation("Screen_Client", "Disposing...");
			Logging.LogInformation("Screen_Client", "Unhook window events");
			this.LostFocus -= new EventHandler(ScreenView_LostFocus);
			this.KeyDown -= new KeyEventHandler(ScreenView_KeyDown);
			this.KeyUp -= new KeyEventHandler(ScreenView_KeyUp);
			this.MouseClick -= new MouseEventHandler(ScreenView_MouseClick);
			this.MouseMove -= new MouseEventHandler(ScreenView_MouseMove);
			this.MouseDown -= new MouseEventHandler(ScreenView_MouseDown);
			this.MouseUp -= new MouseEventHandler(ScreenView_MouseUp);
			this.MouseWheel -= new MouseEventHandler(ScreenView_MouseWheel);

			Logging.LogInformation("Screen_Client", "Inform screentransfer client of disposal");
			GetOut();

			if (components != null) {
				Logging.LogInformation("Screen_Client", "Dispose form components");
				components.Dispose();
				components = null;
			}

			Logging.LogInformation("Screen_Client", "Dispose cursor bitmap");
			CursorBitmap.Dispose();
			CursorBitmap = null;

			if (mDevice != null) {
				Logging.LogInformation("Screen_Client", "Unhook device events");
				mDevice.DeviceLost -= new EventHandler(this.mDevice_DeviceLost);
				mDevice.DeviceResizing -= new CancelEventHandler(this.mDevice_DeviceResizing);

				Logging.LogInformation("Screen_Client", "Dispose D3D device");
				mDevice.Dispose();
				mDevice = null;
			}
			// Returns the thread to the normal power state, undoing ES_DISPLAY_REQUIRED.
			ScreenSaver.SetThreadExecutionState(ScreenSaver.EXECUTION_STATE.ES_CONTINUOUS);

			Logging.LogInformation("Screen_Client", "Call base.Dispose("
				+ disposing.ToString() + ")");
			base.Dispose(disposing);			
		}

		/// <summary>
		/// can you touch it?
		/// </summary>
		public bool CanInvoke {
			get {
				return mCanInvoke;
			}
		}

		protected override bool IsInputKey(Keys keyData) {
			// Every key, arrows and Tab included, goes to KeyDown instead of being used for focus
			// navigation, so it can be forwarded.
			return true;
		}

		public delegate void delegateKeyPressed(KeyEventArgs e);

		/// <summary>
		/// event for when the user has focus and presses a key
		/// </summary>
		public event delegateKeyPressed KeyPressed {
			add {
				mKeyPressed += value;
			}
			remove {
				mKeyPressed -= value;
			}
		}

		private delegateKeyPressed mKeyPressed;

		#region Window events

		/// <summary>
		/// handle events from the screentransfer client
		/// </summary>
		#region Controls events

		private void ScreenView_LostFocus(object sender, EventArgs e) {
			// lost focus
			HandleCustomEvent(1);
		}

		#endregion

		#endregion

		public bool CaptureInputs {
			get {
				return mCapture;
			}
			set {
				// Turning capture on or off drains the queue so input from before the change is
				// never sent.
				if (mCapture != value)
					GetInputs();
				mCapture = value;
			}
		}

		public bool DebugTrace {
			get {
				return mTrace;
			}
			set {
				mTrace = value;
			}
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScreenView));
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			// 
			// imageList
			// 
			this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
			this.imageList.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList.Images.SetKeyName(0, "mouse.png");
			// 
			// ScreenView
			// 
			this.SizeChanged += new System.EventHandler(this.ScreenView_SizeChanged);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Returns the queued input and empties the queue atomically; an empty queue gives an empty
		/// array, never null.
		/// </summary>
		public INPUT[] GetInputs()
		{
			lock (mListInputs)
			{
				lock (mListInputs)
				{
					INPUT[] aRes = new INPUT[mListInputs.Count];
					mListInputs.CopyTo(aRes);
					mListInputs.Clear();
					return aRes;
				}
			}
		}

		/// <summary>
		/// Maps a view point to normalized image coordinates in [0, 1), undoing the letterboxing.
		/// Example: view 800x600, image 1600x900 gives scale 0.5, image height 450, bars 75; y 300
		/// maps to (300-75)/0.5 = 450, then 450/900 = 0.5.
		/// </summary>
		private PointF CalcMousePosition(Point aPoint)
		{
			// because if there is no image, mouse coordinates are to be 0;0
			if (this.Width == 0 || this.Height == 0 ||
				mImageSize.Width == 0 || mImageSize.Height == 0)
				return new PointF(0, 0);

			// determine the scaling of the image
			double imageScale = (double)mImageSize.Width / (double)mImageSize.Height;
			double viewScale = (double)this.Width / (double)this.Height;

			// initial calculation
			double mx = (double)aPoint.X;
			double my = (double)aPoint.Y;

			// calculate scale lines
			if (imageScale > viewScale)
			{
				double imgScale2 = (double)mImageSize.Width / (double)this.Width;
				mx *= imgScale2; // scale up anchor scale

				double scale = (double)this.Width / (double)mImageSize.Width;
				double imageBarSize = scale * mImageSize.Height;
				double viewBarSize = this.Height - imageBarSize;
				viewBarSize /= 2.0;

				// zero the offsets
				my -= viewBarSize;
				my /= scale;
			}
			else
			{
				double imgScale2 = (double)mImageSize.Height / (double)this.Height;
				my *= imgScale2;

				double scale = (double)this.Height / (double)mImageSize.Height;
				double imageBarSize = scale * mImageSize.Width;
				double viewBarSize = this.Width - imageBarSize;
				viewBarSize /= 2.0;

				mx -= viewBarSize;
				mx /= scale;
			}

			// clamp to image boundaries
			mx = Math.Min(Math.Max(mx, 0), (mImageSize.Width - 1));
			my = Math.Min(Math.Max(my, 0), (mImageSize.Height - 1));
			mx /= mImageSize.Width;
			my /= mImageSize.Height;

			// return the calculated coordinates
			return new PointF((float)mx, (float)my);
		}

		/// <summary>
		/// Also reports true when not capturing, so moves are dropped early.
		/// </summary>
		private bool MouseOutOfImage(Point mouseLocation)
		{
			// if we are not capturing inputs,
			// return true
			if (!mCapture)
				return true;

			Size viewSize = this.Size;
			return
				(mouseLocation.X < 0) ||
				(mouseLocation.X >= viewSize.Width) ||
				(mouseLocation.Y < 0) ||
				(mouseLocation.Y >= viewSize.Height);
		}

		/// <summary>
		/// formats mouse events and adds input to the queue to be parsed in Client_Form
		/// </summary>
		/// <param name="msg"></param>
		/// <param name="e"></param>
		/// <param name="data"></param>
		private void HandleMouseEvent(int msg, MouseEventArgs e, int data)
		{
			// Don't input events if we are just viewing
			if (!mCapture) return;

			lock (mListInputs)
			{
				lock (mListInputs)
				{
					// set up mouse input
					INPUT input = new INPUT();
					PointF tpt = CalcMousePosition(e.Location);
					input.type = Constants.INPUT_MOUSE;
					// Scales the normalized position to the int range; the receiving side has to
					// scale it back.
					input.mi.dx = (int)(tpt.X * int.MaxValue);
					input.mi.dy = (int)(tpt.Y * int.MaxValue);
					input.mi.dwExtraInfo = 21069;
					input.mi.time = 0;
					input.mi.mouseData = data;
					input.mi.dwFlags = msg | Constants.MOUSEEVENTF_ABSOLUTE;

					// Add input to queue
					mListInputs.Add(input);
				}
			}
		}

		/// <summary>
		/// formats custom events and adds it to the queue to be parsed in Client_Form
		/// </summary>
		/// <param name="msg"></param>
		private void HandleCustomEvent(int msg)
		{
			try
			{
				// Don't input events if we are just viewing
				if (!mCapture) return;

				lock (mListInputs)
				{
					lock (mListInputs)
					{
						// Set up custom events
						INPUT input = new INPUT();
						// Custom events are sent as type 3 + msg, above the standard INPUT types;
						// lost focus is 1, giving 4.
						input.type = 3 + msg;

						// Add input to queue
						mListInputs.Add(input);
					}
				}

			}
			catch (Exception eHandleCustomEvent)
			{
				System.Diagnostics.Trace.WriteLine(eHandleCustomEvent.ToString());
			}
		}

		/// <summary>
		/// formats keyboard events and adds input to the queue to be parsed in Client_Form
		/// </summary>
		/// <param name="msg"></param>
		/// <param name="e"></param>
		private void HandleKeyboardEvent(int msg, KeyEventArgs e)
		{
			// Don't input events if we are just viewing
			if (!mCapture) return;

			lock (mListInputs)
			{
				// Set up input
				lock (mListInputs)
				{
					INPUT input = new INPUT();

					input.type = Constants.INPUT_KEYBOARD;
					input.ki.wVk = (ushort)e.KeyValue;
					input.ki.wScan = 0;
					input.ki.time = 0;
					input.ki.dwExtraInfo = 0;
					input.ki.dwFlags = msg;

					// Add input to queue
					mListInputs.Add(input);
				}
			}
		}

		/// <summary>
		/// handle mouse or hotkey events
		/// </summary>
		#region Misc events

		private void ScreenView_MouseClick(object sender, MouseEventArgs e)
		{
			if (!Focused)
				Focus();
		}

		#endregion

		#region Mouse events

		private void ScreenView_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			HandleMouseEvent(Constants.MOUSEEVENTF_WHEEL, e, e.Delta);
		}

		private void ScreenView_MouseUp(object sender, MouseEventArgs e)
		{
			int data = 0;
			int keyCode;
			switch (e.Button)
			{
				case System.Windows.Forms.MouseButtons.Left:
					keyCode = Constants.MOUSEEVENTF_LEFTUP;
					break;
				case System.Windows.Forms.MouseButtons.Right:
					keyCode = Constants.MOUSEEVENTF_RIGHTUP;
					break;
				case System.Windows.Forms.MouseButtons.Middle:
					keyCode = Constants.MOUSEEVENTF_MIDDLEUP;
					break;
				case System.Windows.Forms.MouseButtons.XButton1:
					data = Constants.XBUTTON1;
					keyCode = Constants.MOUSEEVENTF_XUP;
					break;
				case System.Windows.Forms.MouseButtons.XButton2:
					data = Constants.XBUTTON2;
					keyCode = Constants.MOUSEEVENTF_XUP;
					break;
				default:
					return;
			}
			HandleMouseEvent(keyCode, e, data);
		}

		private void ScreenView_MouseDown(object sender, MouseEventArgs e)
		{
			int data = 0;
			int keyCode;
			switch (e.Button)
			{
				case System.Windows.Forms.MouseButtons.Left:
					keyCode = Constants.MOUSEEVENTF_LEFTDOWN;
					break;
				case System.Windows.Forms.MouseButtons.Right:
					keyCode = Constants.MOUSEEVENTF_RIGHTDOWN;
					break;
				case System.Windows.Forms.MouseButtons.Middle:
					keyCode = Constants.MOUSEEVENTF_MIDDLEDOWN;
					break;
				case System.Windows.Forms.MouseButtons.XButton1:
					data = Constants.XBUTTON1;
					keyCode = Constants.MOUSEEVENTF_XDOWN;
					break;
				case System.Windows.Forms.MouseButtons.XButton2:
					data = Constants.XBUTTON2;
					keyCode = Constants.MOUSEEVENTF_XDOWN;
					break;
				default:
					return;
			}
			HandleMouseEvent(keyCode, e, data);
		}

		private void ScreenView_MouseMove(object sender, MouseEventArgs e)
		{
			if (MouseOutOfImage(e.Location))
				return;

			DateTime mCurTime = DateTime.Now;
			if (e.Location != mPrevPoint)
				if ((mCurTime - mPrevMoveTime).TotalMilliseconds > 50) {
					mPrevMoveTime = mCurTime;
					mPrevPoint = e.Location;
					HandleMouseEvent(Constants.MOUSEEVENTF_MOVE, e, 0);
				}
		}

		#endregion

		#region Keyboard events

		private void ScreenView_KeyUp(object sender, KeyEventArgs e)
		{
			HandleKeyboardEvent(Constants.KEYEVENTF_KEYUP, e);
		}

		/// <summary>
		/// handle keydown event and raise screen view event
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void ScreenView_KeyDown(object sender, KeyEventArgs e)
		{
			if (mTrace)
				Trace.WriteLine(e.KeyValue.ToString());
			// Flag 0 marks key down; KeyUp sends KEYEVENTF_KEYUP.
			HandleKeyboardEvent(0, e);

			if (mKeyPressed != null) mKeyPressed(e);
		}
		#endregion

		// pause rendering when minimized
		private void ScreenView_SizeChanged(object sender, System.EventArgs e) {
			// A minimized panel has an empty size; presenting to it fails, so rendering pauses
			// until it has a size again.
			pauseRender = this.Size.IsEmpty; 
		}
	}
}
