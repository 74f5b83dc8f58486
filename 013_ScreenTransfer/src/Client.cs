/*
 * Receives a remote screen stream over UDP and shows it in a ScreenView, optionally sending the
 * local user's input back to the sender. The ScreenDataReceiver delivers raw chunks to
 * DataReceivedHandler, which reassembles data blocks in mDataStream and passes each payload to
 * PacketReceived. PacketReceived groups packets by master sequence into DecompressedUpdateSet
 * objects and, when an end-of-update packet arrives, queues the set in mCompleteSets and signals
 * mStartDraw. The draw thread (DrawProc) drains that queue under its lock, paints each set into
 * mScreenBitmap and renders it with frame pacing. Connect notices, full-update requests and input
 * blocks go out on a separate control socket to the sender. Start must come first: InitStart
 * builds sockets, queues, the draw thread and the notice timer before the receiver starts, and
 * Close tears all of it down.
 */
namespace ScreenTransfer
{
    using CMCCommon;
    using Logger;
    using Microsoft.Win32;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Net;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Threading;
    using System.Windows.Forms;

    public class Client
    {
        private delegate void dDraw();

        private delegate void dDrawUpdate(DecompressedUpdateSet updateSet);

        /// <summary>
        /// Backing field for the StartReceive event; the Start overload without a view raises it so
        /// a subscriber can supply the ScreenView by reference.
        /// </summary>
        private Client.OnStartReceive mStartReceive;
        /// <summary>
        /// Milliseconds the draw thread sleeps before rendering, recomputed for each rendered
        /// update in DrawUpdate.
        /// </summary>
        private long mFrameWait;
        /// <summary>
        /// Measures time since the last render; created stopped in DrawProc so the first rendered
        /// update never waits.
        /// </summary>
        private Stopwatch mFrameTime;
        private ScreenDataReceiver mReceiver;
        /// <summary>
        /// Reassembly buffer of Common.ReceiveBufferSize bytes; bytes from index 0 up to mDataPos
        /// are received but not yet decoded.
        /// </summary>
        private byte[] mDataStream;
        private int mDataPos;
        /// <summary>
        /// Set by the receive timeout so the next DataReceivedHandler call discards whatever
        /// partial data is buffered.
        /// </summary>
        private bool mClearBuffer;
        private bool mRecord;
        private bool mPlayRecord;
        /// <summary>
        /// True from InitStart or a corruption report until an end-of-update packet carrying the
        /// full-update flag arrives; while true and ClientRequestFullUpdateAfterError is on,
        /// completed sets are not drawn.
        /// </summary>
        private bool mScreenBroken;
        /// <summary>
        /// FIFO of finished sets waiting for the draw thread; every access takes a lock on this
        /// list, which also guards the hand-off in PacketReceived.
        /// </summary>
        private List<DecompressedUpdateSet> mCompleteSets;
        /// <summary>
        /// Sets still being assembled, keyed by the master sequence number that all their packets
        /// share.
        /// </summary>
        private SortedList<int, DecompressedUpdateSet> mIncompleteSets;
        private RSEncoding mRS;
        private bool mRemoteControl;
        private RawBitmap mScreenBitmap;
        /// <summary>
        /// Pixels saved from under the drawn cursor, so the next update can paint them back before
        /// drawing changes and the cursor again.
        /// </summary>
        private CursorImage mCursorBackground;
        private Point mPrevCursorLocation;
        /// <summary>
        /// Screen size of the last drawn set; a different size makes DrawProc allocate a new
        /// bitmap.
        /// </summary>
        private Size mOldSize;
        private ScreenView mScreen;
        private Common.Connection mScreenDataSocket;
        private Common.Connection mControlDataSocket;
        private Thread mRemote;
        /// <summary>
        /// Sequence number stamped on every DataBlock sent on the control socket, both connect
        /// notices and input blocks; incremented after each use.
        /// </summary>
        private int mCommandSeqNum;
        private bool mMulticast;
        private string mIP;
        private string mSenderIP;
        /// <summary>
        /// Auto-reset signal raised each time a set is queued, waking DrawProc.
        /// </summary>
        private AutoResetEvent mStartDraw;
        private Thread mDraw;
        private bool mRunDraw;
        /// <summary>
        /// Repeats hello notices to the sender until data arrives, and is resumed after a receive
        /// timeout.
        /// </summary>
        private System.Threading.Timer mConnectNoticeTimer;
        /// <summary>
        /// One-shot timer that fires TimedOut when no data has been received for
        /// Common.ReceivingTimeout seconds.
        /// </summary>
        private System.Threading.Timer mTimeoutTimer;
        /// <summary>
        /// The disposing handler attached to the current view, kept so it can be detached on Close
        /// or when a different view is passed to Start.
        /// </summary>
        private ScreenView.delegateScreenViewDisposing mScreenViewDispose;

        /// <summary>
        /// Adds and removes handlers without a lock: each accessor builds the combined delegate
        /// from a snapshot and swaps it in with CompareExchange, retrying if another thread changed
        /// the field in between.
        /// </summary>
        public event Client.OnStartReceive StartReceive
        {
            add
            {
                Client.OnStartReceive current = this.mStartReceive;
                Client.OnStartReceive previous;
                do
                {
                    previous = current;
                    Client.OnStartReceive combined = (Client.OnStartReceive)Delegate.Combine(previous, value);
                    current = Interlocked.CompareExchange<Client.OnStartReceive>(ref this.mStartReceive, combined, previous);
                }
                while ((object)current != (object)previous);
            }
            remove
            {
                Client.OnStartReceive current = this.mStartReceive;
                Client.OnStartReceive previous;
                do
                {
                    previous = current;
                    Client.OnStartReceive combined = (Client.OnStartReceive)Delegate.Remove(previous, value);
                    current = Interlocked.CompareExchange<Client.OnStartReceive>(ref this.mStartReceive, combined, previous);
                }
                while ((object)current != (object)previous);
            }
        }

        /// <summary>
        /// Guards Close only; Close uses TryEnter, so a call arriving on another thread while a
        /// close is running returns at once instead of waiting.
        /// </summary>
        private object mCloseLock = "ScreenTransfer.Client.mCloseLock";

        /// <summary>
        /// Raises the system timer resolution so short Thread.Sleep calls in pacing and polling are
        /// accurate; the finalizer ends that period.
        /// </summary>
        public Client()
        {
            Logging.LogInformation("Screen_Client", "Client initializing");
            Common.InitMemCpy();
            uint minimumPeriod = TimerNative.SetMinimumPeriod();
            Logging.LogInformation("Screen_Client", "Set minimum sleep time to " + minimumPeriod);
            this.mRS = new RSEncoding(Common.MaxPacketsPerEncoding);
            this.mStartDraw = new AutoResetEvent(false);
            this.mDraw = null;
            this.mRunDraw = false;
            this.mScreenBroken = false;
            this.mRemote = null;
            this.mOldSize = new Size(0, 0);
            this.mScreenDataSocket = null;
            this.mStartReceive = null;
            this.mScreenViewDispose = null;
        }

        /// <summary>
        /// Ends the timer period requested in the constructor, then releases everything through
        /// Close.
        /// </summary>
        ~Client()
        {
            TimerNative.EndMinimumPeriod();
            this.Close();
        }

        /// <summary>
        /// Tears down in dependency order: stops receiving first so no new sets arrive, stops both
        /// timers, says goodbye to the sender, closes sockets, stops the draw thread, then disposes
        /// queued sets and the bitmap. Each socket step runs on a background thread joined with a
        /// short timeout, so a blocking Dispose or send delays Close by at most about 100 or 50 ms
        /// per step.
        /// </summary>
        public void Close()
        {
            if (!Monitor.TryEnter(this.mCloseLock))
            {
                return;
            }
            
            try
            {
                // Passing ES_CONTINUOUS alone clears any display- or system-required flag for this
                // thread.
                ScreenSaver.SetThreadExecutionState(ScreenSaver.EXECUTION_STATE.ES_CONTINUOUS);
                this.mRunDraw = false;
                // Going through the property joins or aborts the remote-control thread.
                this.RemoteControl = false;
                Logging.LogInformation("Screen_Client", "Stop multicast receiver");
                if (this.mReceiver != null)
                {
                    this.mReceiver.DataReceived -= new ScreenDataReceiver.OnDataReceived(this.DataReceivedHandler);
                    this.mReceiver.DataCorrupted -= new ScreenDataReceiver.OnDataCorrupted(this.DataCorruptedHandler);
                    this.mReceiver.Stop();
                }
                if (this.mTimeoutTimer != null)
                {
                    this.mTimeoutTimer.Dispose();
                }
                this.mTimeoutTimer = null;
                this.StopConnectNoticeTimer();
                // The Bye notice tells the sender this client is leaving; it is sent on its own
                // thread and waited for 100 ms at most.
                Thread thread = new Thread(() => {
                    var connectNoticeInfo = new ConnectNoticeInfo
                    {
                        Type = Packets.ConnectNoticeType.Bye,
                        SenderIp = this.mSenderIP,
                        Ip = this.mIP
                    };
                    this.SendConnectNotice(connectNoticeInfo);
                })
                {
                    IsBackground = true
                };
                thread.Start();
                thread.Join(100);
                thread = new Thread(() => {
                    Logging.LogInformation("Screen_Client", "Close control data socket");
                    if (this.mControlDataSocket != null)
                    {
                        this.mControlDataSocket.Dispose();
                    }
                    this.mControlDataSocket = null;
                })
                {
                    IsBackground = true
                };
                thread.Start();
                thread.Join(50);
                thread = new Thread(() => {
                    Logging.LogInformation("Screen_Client", "Close data socket");
                    if (this.mScreenDataSocket != null)
                    {
                        this.mScreenDataSocket.Dispose();
                    }
                    this.mScreenDataSocket = null;
                })
                {
                    IsBackground = true
                };
                thread.Start();
                thread.Join(50);
                // Cleared again because the background threads above may not have finished within
                // their join timeouts.
                this.mControlDataSocket = null;
                this.mScreenDataSocket = null;
                this.mReceiver = null;
                if (this.mDraw != null)
                {
                    Logging.LogInformation("Screen_Client", "Close drawing thread");
                    try
                    {
                        // DrawProc checks mRunDraw at least every 50 ms, so a 200 ms join normally
                        // suffices; only a thread still alive after it is aborted.
                        if (this.mDraw.IsAlive && !this.mDraw.Join(200) && this.mDraw.IsAlive)
                        {
                            Logging.LogInformation("Screen_Client", "Abort drawing thread");
                            this.mDraw.Abort();
                        }
                    }
                    catch (Exception exception)
                    {
                        Trace.WriteLine(exception.ToString());
                    }
                    this.mDraw = null;
                }
                // Queued and half-built sets hold decompressed images, so each is disposed before
                // the collections are dropped.
                if (this.mIncompleteSets != null)
                {
                    foreach (DecompressedUpdateSet set in this.mIncompleteSets.Values)
                    {
                        set.Dispose();
                    }
                    this.mIncompleteSets = null;
                }
                if (this.mCompleteSets != null)
                {
                    foreach (DecompressedUpdateSet set in this.mCompleteSets)
                    {
                        set.Dispose();
                    }
                    this.mCompleteSets = null;
                }
                this.mRS = null;
                if (this.mScreenBitmap != null)
                {
                    Logging.LogInformation("Screen_Client", "Dispose screen bitmap");
                    this.mScreenBitmap.Dispose();
                    this.mScreenBitmap = null;
                }
                this.mCursorBackground = null;
                // The view is handed null to render, and the disposing handler is detached so
                // disposing the view later does not call back into Stop.
                if (this.mScreen != null)
                {
                    this.mScreen.Render(null);
                    if (this.mScreenViewDispose != null)
                    {
                        this.mScreen.OnScreenViewDisposing -= this.mScreenViewDispose;
                    }
                    this.mScreen = null;
                }
                this.mScreenViewDispose = null;
            }
            finally
            {
                Monitor.Exit(this.mCloseLock);
            }
        }

        /// <summary>
        /// Asks StartReceive subscribers for a view by reference; when one is supplied, its
        /// disposing event is wired to stop this client. With no subscriber or no view assigned,
        /// mScreen stays null.
        /// </summary>
        public void Start(string aIp, string aSenderIp, bool aMulticast, Dictionary<short, string> aProperties)
        {
            this.mScreen = null;
            if (this.mStartReceive != null && this.mScreen == null)
            {
                this.mStartReceive(ref this.mScreen);
                if (this.mScreen != null)
                {
                    this.mScreen.OnScreenViewDisposing += new ScreenView.delegateScreenViewDisposing(this.mScreen_OnScreenViewDisposing);
                }
            }
            this.InitStart(aIp, aSenderIp, aMulticast, aProperties);
        }

        /// <summary>
        /// Replaces any previously attached view: the old view's disposing handler is removed
        /// first, so only the new view can stop this client.
        /// </summary>
        public void Start(string aIp, string aSenderIp, bool aMulticast, Dictionary<short, string> aProperties, ScreenView aScreenView)
        {
            Logging.LogInformation("Screen_Client", "Starting: ip:" + aIp + " sender:" + aSenderIp + " multicast:" + aMulticast.ToString());
            if (this.mScreenViewDispose != null && this.mScreen != null)
            {
                this.mScreen.OnScreenViewDisposing -= this.mScreenViewDispose;
            }
            this.mScreen = aScreenView;
            this.mScreenViewDispose = new ScreenView.delegateScreenViewDisposing(this.mScreen_OnScreenViewDisposing);
            this.mScreen.OnScreenViewDisposing += this.mScreenViewDispose;
            this.InitStart(aIp, aSenderIp, aMulticast, aProperties);
        }

        public void Stop()
        {
            Logging.LogInformation("Screen_Client", "Stop receiving");
            this.Close();
        }

        /// <summary>
        /// Stops receiving when the view is being disposed, then forgets the view so drawing and
        /// remote control stop using it.
        /// </summary>
        private void mScreen_OnScreenViewDisposing()
        {
            Logging.LogInformation("Screen_Client", "Screenview disposing, stop receiving");
            this.Stop();
            this.mScreen = null;
        }

        /// <summary>
        /// Order matters here: properties are applied first, queues exist before the draw thread
        /// starts locking them, registry flags are loaded before they are tested, the receive
        /// buffer exists before the receiver can deliver data, and the control socket exists before
        /// the notice timer sends. An existing data socket means Start already ran without Close,
        /// so only the properties are updated.
        /// </summary>
        private void InitStart(string aIp, string aSenderIp, bool aMulticast, Dictionary<short, string> aProperties)
        {
            Logging.LogInformation("Screen_Client", "Initializing start");
            this.SetProperties(aProperties);
            if (this.mScreenDataSocket != null)
            {
                Logging.LogInformation("Screen_Client", "Data socket exists, break from initialize");
                return;
            }
            if (this.mReceiver == null)
            {
                this.mReceiver = new ScreenDataReceiver();
                this.mReceiver.DataReceived += new ScreenDataReceiver.OnDataReceived(this.DataReceivedHandler);
                this.mReceiver.DataCorrupted += new ScreenDataReceiver.OnDataCorrupted(this.DataCorruptedHandler);
                this.mReceiver.DataStreamActivated += new ScreenDataReceiver.OnDataStreamActivate(this.DataStreamActivated);
            }
            this.mOldSize = new System.Drawing.Size(0, 0);
            this.mRemoteControl = false;
            this.mCommandSeqNum = 0;
            // Treat the screen as broken until the first full update, so partial updates are not
            // drawn onto an empty bitmap when ClientRequestFullUpdateAfterError is on.
            this.mScreenBroken = true;
            Logging.LogInformation("Screen_Client", "Create data socket");
            UdpClient socket = Common.GetUdpClient(aIp, true, aMulticast, false);
            this.mScreenDataSocket = new Common.Connection(aIp, socket);
            this.mCompleteSets = new List<DecompressedUpdateSet>();
            this.mIncompleteSets = new SortedList<int, DecompressedUpdateSet>();
            this.mRecord = false;
            this.mPlayRecord = false;
            this.LoadRegistrySettings();
            Logging.LogInformation("Screen_Client", "Create draw thread");
            this.mRunDraw = true;
            this.mDraw = new Thread(new ThreadStart(this.DrawProc));
            this.mDraw.IsBackground = false;
            this.mDraw.Start();
            if (this.mRecord)
            {
                Logging.LogInformation("Screen_Client", "DEBUG: Start recording received data.");
                this.mReceiver.StartRecord(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\PRIDELIO\ScreenTransfer\");
            }
            Logging.LogInformation("Screen_Client", "Create receive buffer");
            this.mDataPos = 0;
            this.mDataStream = new byte[Common.ReceiveBufferSize];
            this.mClearBuffer = false;
            this.mMulticast = aMulticast;
            this.mIP = aIp;
            this.mSenderIP = aSenderIp;
            Logging.LogInformation("Screen_Client", "Create control data socket");
            // The control socket is created for the sender's address; SendConnectNotice and Send
            // use it for all outgoing traffic.
            this.mControlDataSocket = new Common.Connection(this.mSenderIP, Common.GetUdpClient(this.mSenderIP, false, false, true));
            // The hello type tells the sender whether this client joined by unicast or multicast.
            if (!this.mMulticast)
            {
                this.StartConnectionNotice(Packets.ConnectNoticeType.HelloUnicast);
            }
            else
            {
                this.StartConnectionNotice(Packets.ConnectNoticeType.HelloMulticast);
            }
            // InitRecording returns false on cancel or when no view exists, which falls through to
            // live receiving on the data socket.
            if (this.mPlayRecord)
            {
                this.mPlayRecord = this.InitRecording();
            }
            if (!this.mPlayRecord)
            {
                Logging.LogInformation("Screen_Client", "Start receiver");
                this.mReceiver.Start(this.mScreenDataSocket);
            }
        }

        /// <summary>
        /// Resumes hello notices 5 ms from now and then every Common.ConnectNoticeInterval ms;
        /// relies on the timer created by StartConnectionNotice in InitStart.
        /// </summary>
        private void ResetConnectNoticeTimer()
        {
            this.mConnectNoticeTimer.Change(5, Common.ConnectNoticeInterval);
        }

        /// <summary>
        /// Disables the timer with infinite due time and period without disposing it, so
        /// ResetConnectNoticeTimer can resume it later; a timer already disposed is only logged.
        /// </summary>
        private void StopConnectNoticeTimer()
        {
            try
            {
                if (this.mConnectNoticeTimer != null)
                {
                    this.mConnectNoticeTimer.Change(-1, -1);
                }
            }
            catch (ObjectDisposedException)
            {
                Logging.LogWarning("Screen_Client", "StopConnectNoticeTimer caused ObjectDisposedException on mConnectNoticeTimer object");
            }
        }

        /// <summary>
        /// Discards any earlier notice timer and starts a new one that sends a notice of the given
        /// type 5 ms from now and then every ConnectNoticeInterval ms, carrying the IPs and type as
        /// its state.
        /// </summary>
        private void StartConnectionNotice(Packets.ConnectNoticeType aType)
        {
            if (this.mConnectNoticeTimer != null)
            {
                this.mConnectNoticeTimer.Change(-1, -1);
                this.mConnectNoticeTimer.Dispose();
                this.mConnectNoticeTimer = null;
            }
            Logging.LogInformation("Screen_Client", "Start notice timer (IP=" + this.mIP + ", sender=" + this.mSenderIP + ", type=" + aType.ToString() + ")");
            ConnectNoticeInfo state = new ConnectNoticeInfo();
            state.Ip = this.mIP;
            state.SenderIp = this.mSenderIP;
            state.Type = aType;
            this.mConnectNoticeTimer = new System.Threading.Timer(new TimerCallback(this.SendConnectNoticeHandler), state, 5, Common.ConnectNoticeInterval);
        }

        /// <summary>
        /// Runs on the view's UI thread, marshalling itself there through Invoke when needed, since
        /// it shows a file dialog and message boxes. It loops until a file ending in .record is
        /// chosen or the dialog is cancelled, then starts the receiver from that file.
        /// </summary>
        private bool InitRecording()
        {
            if (this.mScreen == null)
            {
                return false;
            }
            if (this.mScreen.InvokeRequired)
            {
                return (bool)this.mScreen.Invoke(new delegateInitRecording(this.InitRecording));
            }
            Logging.LogInformation("Screen_Client", "Starting record playback...");
            bool folderExists = true;
            OpenFileDialog dialog = new OpenFileDialog();
            string path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\PRIDELIO\ScreenTransfer\";
            if (!Directory.Exists(path))
            {
                Logging.LogWarning("Screen_Client", "Screen record folder does not exist");
                folderExists = false;
            }
            while (true)
            {
                Logging.LogInformation("Screen_Client", "Open file selection dialog.");
                if (folderExists)
                {
                    dialog.InitialDirectory = path;
                }
                dialog.Title = "Open screen recording file";
                dialog.Filter = "Screen record files|*.record";
                dialog.FilterIndex = 1;
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    Logging.LogInformation("Screen_Client", "Start record playback cancelled.");
                    return false;
                }
                if (dialog.FileName.EndsWith(".record"))
                {
                    break;
                }
                Logging.LogError("Screen_Client", "Record playback error: \"" + dialog.FileName + "\" is not a record file!");
                MessageBox.Show("\"" + dialog.FileName + "\" is not a record file.", "File open error");
            }
            Logging.LogInformation("Screen_Client", "Start record playback: \"" + dialog.FileName + "\"");
            this.mReceiver.Start(dialog.FileName);
            return true;
        }

        /// <summary>
        /// Reads two debug flags under the shared-components registry root: nonzero ClientRecord
        /// saves received data, nonzero ClientPlayRecord replays a file. If the key cannot be
        /// opened or created, the exception is ignored and both stay false; if both are set,
        /// playback wins.
        /// </summary>
        private void LoadRegistrySettings()
        {
            Logging.LogInformation("Screen_Client", "Load registry settings");
            RegistryKey localMachine = Registry.LocalMachine;
            RegistryKey key = null;
            try
            {
                key = localMachine.CreateSubKey(CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\ScreenTransfer");
            }
            catch (Exception)
            {
            }
            if (key != null)
            {
                int record = (int)key.GetValue("ClientRecord", 0);
                if (record != 0)
                {
                    this.mRecord = true;
                }
                int playRecord = (int)key.GetValue("ClientPlayRecord", 0);
                if (playRecord != 0)
                {
                    this.mPlayRecord = true;
                }
                key.Close();
            }
            if (this.mRecord && this.mPlayRecord)
            {
                Logging.LogWarning("Screen_Client", "ClientRecord and ClientPlayRecord registry values cannot be simultaneously true. Setting ClientRecord to false, doing record playback only.");
                this.mRecord = false;
            }
            localMachine.Close();
        }

        /// <summary>
        /// Timer callback for the hello notices; the state object is the ConnectNoticeInfo built in
        /// StartConnectionNotice.
        /// </summary>
        private void SendConnectNoticeHandler(object state)
        {
            ConnectNoticeInfo info = (ConnectNoticeInfo)state;
            this.SendConnectNotice(info);
        }

        /// <summary>
        /// Same unpacking as the hello callback, for a full-update request carried by a timer.
        /// </summary>
        private void SendFullUpdateRequestHandler(object state)
        {
            ConnectNoticeInfo info = (ConnectNoticeInfo)state;
            this.SendConnectNotice(info);
        }

        /// <summary>
        /// Wraps a ConnectNotice in a DataBlock with the next command sequence number and sends it
        /// to the sender's control port. The notice carries the type, this client's IP and the
        /// primary display size as shorts; a 1920x1080 display sends 1920 and 1080. A missing
        /// socket or sender IP sends nothing, and send errors are logged, not thrown.
        /// </summary>
        private void SendConnectNotice(ConnectNoticeInfo info)
        {
            if (this.mControlDataSocket == null)
            {
                Logging.LogWarning("Screen_Client", "Control data socket is closed");
            }
            else if (info.SenderIp != null)
            {
                byte[] data = null;
                Rectangle rectangle;
                Packets.DataBlock block;
                IPEndPoint remoteEP = null;
                try
                {
                    rectangle = User32.GetPrimaryDisplayRect();
                    remoteEP = new IPEndPoint(IPAddress.Parse(info.SenderIp), Common.ControlPort);
                    block = new Packets.DataBlock(this.mCommandSeqNum++);
                    data = Packets.ConnectNotice.Encode(info.Type, info.Ip, (short)rectangle.Width, (short)rectangle.Height);
                    block.AddData(data);
                    data = block.Encode();
                    Logging.LogInformation("Screen_Client", "Send connect notice, screen size:" + rectangle.Size.ToString());
                    this.mControlDataSocket.Client.Send(data, data.Length, remoteEP);
                }
                catch (Exception exception)
                {
                    Logging.LogError("Screen_Client", "Could not send full update request to " + remoteEP + ". Error message: " + exception.ToString());
                }
            }
        }

        /// <summary>
        /// Logs every supplied property, then copies keys 4, 11 and 14 into Common's static
        /// settings for max FPS, auto resize and full-update-after-error; these are static, so they
        /// apply to all clients in the process. Missing keys leave the current values; a
        /// non-numeric value makes Convert.ToInt32 throw out of this method.
        /// </summary>
        public void SetProperties(Dictionary<short, string> aProperties)
        {
            string str = null;
            if (aProperties != null)
            {
                if (aProperties.Count != 0)
                {
                    string propertyList = "";
                    foreach (KeyValuePair<short, string> pair in aProperties)
                    {
                        propertyList = propertyList + ((Common.Properties)pair.Key).ToString() + "=" + pair.Value.ToString() + "   ";
                    }
                    Logging.LogInformation("Screen_Client", "Client properties: " + propertyList);
                }
                if (Common.ReadProperty(aProperties, 4, ref str))
                {
                    Common.ClientMaxFPS = Convert.ToInt32(str);
                }
                if (Common.ReadProperty(aProperties, 11, ref str))
                {
                    Common.UseAutoResize = Convert.ToInt32(str) != 0;
                }
                if (Common.ReadProperty(aProperties, 14, ref str))
                {
                    Common.ClientRequestFullUpdateAfterError = Convert.ToInt32(str) != 0;
                }
            }
        }

        /// <summary>
        /// Switching on starts RemoteProc once; switching off gives the thread 200 ms to see the
        /// flag and leave its loop, then aborts it. RemoteProc checks the flag once per frame
        /// interval, so a low ClientMaxFPS can make the join time out.
        /// </summary>
        public bool RemoteControl
        {
            get
            {
                return this.mRemoteControl;
            }
            set
            {
                if (this.mRemoteControl != value)
                {
                    this.mRemoteControl = value;
                    if (value)
                    {
                        Logging.LogInformation("Screen_Client", "RemoteControl = true");
                        if (this.mRemote == null)
                        {
                            Logging.LogInformation("Screen_Client", "Create remote control thread");
                            this.mRemote = new Thread(new ThreadStart(this.RemoteProc));
                            this.mRemote.IsBackground = false;
                            this.mRemote.Start();
                        }
                    }
                    else
                    {
                        Logging.LogInformation("Screen_Client", "RemoteControl = false");
                        if (this.mRemote != null)
                        {
                            Logging.LogInformation("Screen_Client", "Close remote control thread");
                            if (!this.mRemote.Join(200))
                            {
                                try
                                {
                                    Logging.LogInformation("Screen_Client", "Abort remote control thread");
                                    this.mRemote.Abort();
                                }
                                catch (Exception exception)
                                {
                                    Trace.WriteLine(exception.ToString());
                                }
                            }
                        }
                        this.mRemote = null;
                    }
                }
            }
        }

        /// <summary>
        /// Applies one set to mScreenBitmap in a fixed order: first restore the pixels saved under
        /// the previous cursor, then paint low-quality changes, then high-quality ones over them,
        /// then save the area under the new cursor and draw the cursor. The frame is rendered only
        /// if something changed and sync is true; with sync false the bitmap is still updated so
        /// later frames build on it, but rendering and pacing are skipped to drain a backlog.
        /// </summary>
        private void DrawUpdate(DecompressedUpdateSet updateSet, bool sync)
        {
            bool data = false;
            try
            {
                if (((updateSet != null) && (this.mDraw != null)) && (this.mScreen != null))
                {
                    if (((this.mCursorBackground != null) && (this.mCursorBackground.Image != null)) && this.mCursorBackground.Updated)
                    {
                        BitmapTools.CopyAndResizeBitmap(this.mCursorBackground.Image, this.mCursorBackground.ImageRect, this.mScreenBitmap, this.mCursorBackground.Rect);
                    }
                    if (updateSet.lowQImage != null)
                    {
                        ScreenUpdate.DrawChanges(updateSet.lowQImage, this.mScreenBitmap, updateSet.lowQChanges, updateSet.lowQCompressedBlockSize, updateSet.lowQDrawBlockSize);
                        data = true;
                    }
                    if (updateSet.highQImage != null)
                    {
                        ScreenUpdate.DrawChanges(updateSet.highQImage, this.mScreenBitmap, updateSet.highQChanges, updateSet.highQCompressedBlockSize, updateSet.highQDrawBlockSize);
                        data = true;
                    }
                    if (updateSet.CursorLocationSet)
                    {
                        // Converts the cursor from sender desktop coordinates to bitmap
                        // coordinates: with bounds at left 1920, top 0, a cursor at (2000, 50)
                        // becomes (80, 50).
                        updateSet.CursorLocation = new Point(updateSet.CursorLocation.X - updateSet.ScreenBounds.Left, updateSet.CursorLocation.Y - updateSet.ScreenBounds.Top);
                        if (((updateSet.CursorLocation.X >= 0) && (updateSet.CursorLocation.Y >= 0)) && ((updateSet.CursorLocation.X < updateSet.ScreenBounds.Width) && (updateSet.CursorLocation.Y < updateSet.ScreenBounds.Height)))
                        {
                            if (this.mPrevCursorLocation != updateSet.CursorLocation)
                            {
                                data = true;
                            }
                            this.mPrevCursorLocation = updateSet.CursorLocation;
                            if (this.mCursorBackground == null)
                            {
                                // The saved background is a 32x32 bitmap in the screen's pixel
                                // format; only its position changes per update.
                                this.mCursorBackground = new CursorImage(new RawBitmap(0x20, 0x20, this.mScreenBitmap.PixelFormat), new Rectangle(0, 0, 0x20, 0x20));
                            }
                            this.mCursorBackground.Rect.X = updateSet.CursorLocation.X;
                            this.mCursorBackground.Rect.Y = updateSet.CursorLocation.Y;
                            BitmapTools.CopyAndResizeBitmap(this.mScreenBitmap, this.mCursorBackground.Rect, this.mCursorBackground.Image, this.mCursorBackground.ImageRect);
                            BitmapTools.DrawBitmap(this.mScreen.CursorBitmap, this.mCursorBackground.ImageRect, this.mScreenBitmap, this.mCursorBackground.Rect);
                            this.mCursorBackground.Updated = true;
                        }
                        else if (this.mCursorBackground != null)
                        {
                            // Cursor outside the captured area: nothing was drawn over the bitmap,
                            // so the stale background must not be painted back next time.
                            this.mCursorBackground.Updated = false;
                        }
                    }
                    if (data)
                    {
                        if (sync)
                        {
                            this.mFrameWait = 0L;
                            if (this.mFrameTime.IsRunning)
                            {
                                // Waits three quarters of the sender's frame time minus what has
                                // already passed, capped at 100 ms: frameTime 40 and 12 ms elapsed
                                // gives (40 - 12) * 0.75 = 21 ms. A negative result means no wait.
                                this.mFrameWait = (long)(((double)updateSet.frameTime - this.mFrameTime.ElapsedMilliseconds) * 0.75);
                            }
                            if (this.mFrameWait > 100L)
                            {
                                this.mFrameWait = 100L;
                            }
                            if (this.mFrameWait > 0L)
                            {
                                if (sync)
                                {
                                    Thread.Sleep((int)this.mFrameWait);
                                }
                            }
                            this.mFrameTime.Reset();
                            this.mFrameTime.Start();
                            this.mScreen.Render(this.mScreenBitmap);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.ToString());
            }
        }

        /// <summary>
        /// Draw thread body. It waits on mStartDraw with a 50 ms timeout, so clearing mRunDraw
        /// stops it within about that time, then drains mCompleteSets oldest first. Each set is
        /// taken under the lock but drawn outside it, so PacketReceived can keep queuing meanwhile.
        /// Every dequeued set is disposed after drawing, including sets with an empty screen size,
        /// which are not drawn.
        /// </summary>
        private void DrawProc()
        {
            DecompressedUpdateSet set;
            bool sync;
            this.mFrameTime = new Stopwatch();
            this.mFrameTime.Stop();
            this.mFrameWait = 0L;
            try
            {
                sync = true;
                while (this.mRunDraw)
                {
                    if (!this.mStartDraw.WaitOne(50, false))
                    {
                        continue;
                    }
                    while (this.mRunDraw)
                    {
                        lock (this.mCompleteSets)
                        {
                            if (this.mCompleteSets.Count == 0)
                            {
                                break;
                            }
                            if (this.mCompleteSets.Count > 50)
                            {
                                Logging.LogWarning("Screen_Client", "Draw queue is long: " + this.mCompleteSets.Count + " sets");
                            }
                            set = this.mCompleteSets[0];
                            this.mCompleteSets.RemoveAt(0);
                            // Decided after removal: fewer than 5 remaining sets means render with
                            // pacing; a longer queue draws without rendering to catch up.
                            sync = this.CheckSync();
                        }
                        if (!set.ScreenBounds.Size.Equals(new System.Drawing.Size(0, 0)))
                        {
                            // A new screen size needs a new 32bpp bitmap; the cursor background is
                            // dropped because its pixels and position belong to the old one.
                            if (!this.mOldSize.Equals(set.ScreenBounds.Size))
                            {
                                this.mCursorBackground = null;
                                this.mOldSize = set.ScreenBounds.Size;
                                if (this.mScreenBitmap != null)
                                {
                                    this.mScreenBitmap.Dispose();
                                }
                                this.mScreenBitmap = new RawBitmap(set.ScreenBounds.Width, set.ScreenBounds.Height, PixelFormat.Format32bppRgb);
                                this.mScreen.ImageSize = this.mScreenBitmap.Size;
                            }
                            try
                            {
                                this.DrawUpdate(set, sync);
                            }
                            catch (Exception exception)
                            {
                                Trace.WriteLine("ERROR: " + exception.ToString());
                            }
                        }
                        try
                        {
                            set.Dispose();
                        }
                        catch (Exception exception)
                        {
                            Trace.WriteLine("ERROR: " + exception.ToString());
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.ToString());
            }
        }

        /// <summary>
        /// Returns true while fewer than 5 sets wait, e.g. 7 queued gives false. Taking the lock
        /// again is allowed because Monitor locks are re-entrant on the calling thread.
        /// </summary>
        private bool CheckSync()
        {
            int count;
            lock (this.mCompleteSets)
            {
                count = this.mCompleteSets.Count;
            }
            return (count < 5);
        }

        /// <summary>
        /// Called for every received chunk and every corruption report: stops hello notices and
        /// re-arms the one-shot timeout to ReceivingTimeout seconds, e.g. 5 becomes 5000 ms. The
        /// timer is created disabled on first use.
        /// </summary>
        private void ResetTimeout()
        {
            this.StopConnectNoticeTimer();
            if (this.mTimeoutTimer == null)
            {
                this.mTimeoutTimer = new System.Threading.Timer(new TimerCallback(this.TimedOut), null, -1, -1);
            }
            this.mTimeoutTimer.Change(Common.ReceivingTimeout * 0x3e8, -1);
        }

        /// <summary>
        /// After a silent period, the partial data in the buffer is marked for discarding and hello
        /// notices resume until the sender answers.
        /// </summary>
        private void TimedOut(object state)
        {
            Logging.LogInformation("Screen_Client", "Receiving timeout!");
            this.mClearBuffer = true;
            this.ResetConnectNoticeTimer();
        }

        /// <summary>
        /// When the receiver reports the stream as active, hellos stop, queued and half-built sets
        /// are cleared and a full screen is requested so drawing restarts from a complete image.
        /// </summary>
        private void DataStreamActivated()
        {
            Logging.LogInformation("Screen_Client", "Data stream activated!");
            this.StopConnectNoticeTimer();
            this.RestartStream();
            this.SendFullscreenQuery();
        }

        /// <summary>
        /// Marks the image broken so PacketReceived withholds sets until a full update arrives,
        /// when that setting is on.
        /// </summary>
        private void DataCorruptedHandler()
        {
            Logging.LogInformation("Screen_Client", "Data stream corrupted!");
            this.ResetTimeout();
            this.mScreenBroken = true;
        }

        /// <summary>
        /// Requests a full update only when ClientRequestFullUpdateAfterError is on; PacketReceived
        /// calls this for each set it withholds.
        /// </summary>
        private void AskFullscreen()
        {
            if (Common.ClientRequestFullUpdateAfterError)
            {
                this.SendFullscreenQuery();
            }
        }

        private void RestartStream()
        {
            lock (this.mCompleteSets)
            {
                this.mCompleteSets.Clear();
            }
            lock (this.mIncompleteSets)
            {
                this.mIncompleteSets.Clear();
            }
        }

        /// <summary>
        /// Sends a single FullUpdate notice directly, not through the repeating timer.
        /// </summary>
        private void SendFullscreenQuery()
        {
            ConnectNoticeInfo info = new ConnectNoticeInfo();
            info.Ip = this.mIP;
            info.SenderIp = this.mSenderIP;
            info.Type = Packets.ConnectNoticeType.FullUpdate;
            this.SendConnectNotice(info);
        }

        /// <summary>
        /// Appends each chunk to mDataStream and decodes as many complete blocks as it holds;
        /// incomplete data stays buffered for the next call. If the chunk would not fit after the
        /// existing bytes, the buffer is restarted at 0 and the partial data lost. PeekLength reads
        /// a block's payload length from the header; a value below 1 means no usable block starts
        /// at index 0, and FindNext with 1 may adjust the buffer and position through its ref
        /// arguments.
        /// </summary>
        private void DataReceivedHandler(int aMasterSequence, byte[] aData, int aCount)
        {
            this.ResetTimeout();
            int blockLength = 0;
            int consumed = 0;
            if (this.mClearBuffer)
            {
                this.mClearBuffer = false;
                this.mDataPos = 0;
            }
            if ((this.mDataPos + aCount) > Common.ReceiveBufferSize)
            {
                this.mDataPos = 0;
            }
            Buffer.BlockCopy(aData, 0, this.mDataStream, this.mDataPos, aCount);
            this.mDataPos += aCount;
            while (this.mDataPos > Packets.DataBlock.HeaderLen)
            {
                blockLength = Packets.DataBlock.PeekLength(this.mDataStream, 0, this.mDataPos);
                if (blockLength < 1 && Packets.DataBlock.FindNext(ref this.mDataStream, ref this.mDataPos, 1))
                {
                    continue;
                }
                // Header plus payload not fully buffered yet: wait for more data.
                if ((blockLength + Packets.DataBlock.HeaderLen) > this.mDataPos)
                {
                    return;
                }
                // Decoding goes ahead only when FindNext with 0 returns false; otherwise the loop
                // re-checks whatever it left in the buffer.
                if (!Packets.DataBlock.FindNext(ref this.mDataStream, ref this.mDataPos, 0))
                {
                    if (this.mDataPos < (blockLength + Packets.DataBlock.HeaderLen))
                    {
                        Logging.LogWarning("Screen_Client", "Not enough data to process sequence " + aMasterSequence + "!");
                        return;
                    }
                    try
                    {
                        byte[] payload = null;
                        int payloadLength = 0;
                        int blockSequence = 0;
                        // Decode returns how many bytes the block used; the payload is then
                        // handled as one packet of the set with this master sequence.
                        consumed = Packets.DataBlock.Decode(this.mDataStream, 0, this.mDataPos, ref blockSequence, ref payload, ref payloadLength);
                        this.PacketReceived(aMasterSequence, payload, blockLength);
                    }
                    catch (InvalidDataException)
                    {
                        Logging.LogInformation("Screen_Client", "Invalid data!");
                        consumed = 0;
                        Packets.DataBlock.FindNext(ref this.mDataStream, ref this.mDataPos, 1);
                    }
                    catch (ExternalException)
                    {
                        Logging.LogInformation("Screen_Client", "External exception from PacketReceived handler!");
                        consumed = 0;
                        Packets.DataBlock.FindNext(ref this.mDataStream, ref this.mDataPos, 1);
                    }
                    // Moves undecoded bytes to the front so the next block starts at index 0: with
                    // mDataPos 300 and 120 consumed, 180 bytes are copied down and mDataPos
                    // becomes 180.
                    if ((this.mDataPos - consumed) == 0)
                    {
                        this.mDataPos = 0;
                    }
                    else if (consumed != 0)
                    {
                        byte[] remaining = new byte[this.mDataPos - consumed];
                        this.mDataPos -= consumed;
                        Buffer.BlockCopy(this.mDataStream, consumed, remaining, 0, this.mDataPos);
                        Buffer.BlockCopy(remaining, 0, this.mDataStream, 0, this.mDataPos);
                    }
                }
            }
        }

        /// <summary>
        /// Applies one packet to the set for master sequence aId, creating the set on first sight.
        /// The first payload byte selects the decoder: 0 screen bounds and frame time, 2 a
        /// compressed change set whose quality byte picks the low (0) or high (1) slot, 6 cursor
        /// position, 3 end of update. Other values change nothing. A new set is registered only
        /// after its packet was applied, so an exception leaves it out of mIncompleteSets.
        /// </summary>
        private void PacketReceived(int aId, byte[] aData, int aCount)
        {
            try
            {
                bool fullUpdate = false;
                bool updateEnded = false;
                bool isNewSet = false;
                DecompressedUpdateSet set;
                if (!this.mIncompleteSets.ContainsKey(aId))
                {
                    set = new DecompressedUpdateSet(aId);
                    isNewSet = true;
                }
                else
                {
                    set = this.mIncompleteSets[aId];
                }
                switch (aData[0])
                {
                    case 0:
                        {
                            short left;
                            short top;
                            short width;
                            short height;
                            byte screenFlags;
                            int frameTime;
                            Packets.ScreenInfo.Decode(aData, 0, aCount, out left, out top, out width, out height, out screenFlags, out frameTime);
                            set.ScreenBounds = new Rectangle(left, top, width, height);
                            set.frameTime = frameTime;
                            break;
                        }

                    case 2:
                        {
                            byte quality;
                            byte[] imageData;
                            int imageLength;
                            int drawBlockSize;
                            int compressedBlockSize;
                            int[] changes;
                            int reserved;
                            Packets.ImgData.Decode(aData, 0, aCount, out quality, out imageData, out imageLength);
                            if (quality == 0)
                            {
                                ScreenUpdate.DecompressChangeSet(imageData, 0, imageLength, out set.lowQImage, out drawBlockSize, out compressedBlockSize, out changes, out reserved);
                                set.lowQChanges = changes;
                                set.lowQCompressedBlockSize = compressedBlockSize;
                                set.lowQDrawBlockSize = drawBlockSize;
                            }
                            if (quality == 1)
                            {
                                ScreenUpdate.DecompressChangeSet(imageData, 0, imageLength, out set.highQImage, out drawBlockSize, out compressedBlockSize, out changes, out reserved);
                                set.highQChanges = changes;
                                set.highQCompressedBlockSize = compressedBlockSize;
                                set.highQDrawBlockSize = drawBlockSize;
                            }
                            break;
                        }

                    case 6:
                        {
                            int cursorX;
                            int cursorY;
                            Packets.CursorPosition.Decode(aData, 0, aCount, out cursorX, out cursorY);
                            set.CursorLocation = new Point(cursorX, cursorY);
                            set.CursorLocationSet = true;
                            break;
                        }

                    case 3:
                        Packets.EndUpdate.Decode(aData, 0, aCount, ref fullUpdate);
                        updateEnded = true;
                        break;
                }
                if (updateEnded)
                {
                    // The end of an update is handled under the queue lock so the broken flag and
                    // the queue change together with respect to the draw thread.
                    lock (this.mCompleteSets)
                    {
                        if (this.mScreenBroken && fullUpdate)
                        {
                            this.mScreenBroken = false;
                        }
                        this.mIncompleteSets.Remove(set.Id);
                        // Equivalent to: setting off, or screen not broken. A set finished while
                        // the screen is still broken is dropped from tracking and triggers another
                        // full-update request.
                        if (!Common.ClientRequestFullUpdateAfterError || (Common.ClientRequestFullUpdateAfterError && !this.mScreenBroken))
                        {
                            this.mCompleteSets.Add(set);
                            this.mStartDraw.Set();
                        }
                        else
                        {
                            Logging.LogInformation("Screen_Client", "Screen is still broken!");
                            this.AskFullscreen();
                        }
                    }
                }
                if (isNewSet)
                {
                    this.mIncompleteSets.Add(set.Id, set);
                }
            }
            catch (Exception exception)
            {
                Logging.LogInformation("Screen_Client", "Exception in packet handling: " + exception.ToString());
                Trace.WriteLine(exception.ToString());
            }
        }

        /// <summary>
        /// Remote-control thread. It waits for the flag and a view, turns on input capture, then
        /// every 1000 / ClientMaxFPS ms (25 gives 40 ms) sends captured input as one DataBlock.
        /// Input records of type 3 or more are markers, not input: each splits the run of ordinary
        /// inputs, and type 4 also adds a LostFocus command. For [key, key, type 4, mouse] the
        /// block holds Inputs(0, 2), LostFocus, then Inputs(3, 1). Capture is turned off on exit if
        /// the view is still alive.
        /// </summary>
        private void RemoteProc()
        {
            try
            {
                while (!this.RemoteControl)
                {
                    Thread.Sleep(50);
                }
                while (this.RemoteControl && (this.mScreen == null))
                {
                    Thread.Sleep(50);
                }
                this.mScreen.CaptureInputs = true;
                while (this.RemoteControl)
                {
                    Thread.Sleep((int)(1000.0 / Common.ClientMaxFPS));
                    if ((this.mScreen != null) && this.mScreen.CanInvoke)
                    {
                        byte[] data;
                        Input.INPUT[] inputs = this.mScreen.GetInputs();
                        if (inputs.Length != 0)
                        {
                            Packets.DataBlock block;
                            int start;
                            Packets.GeneralCommand command;
                            int index;
                            block = new Packets.DataBlock(this.mCommandSeqNum++);
                            start = 0;
                            for (index = 0; index < inputs.Length; index++)
                            {
                                command = Packets.GeneralCommand.None;
                                if (inputs[index].type >= 3)
                                {
                                    if ((index - start) > 0)
                                    {
                                        data = Packets.Inputs.Encode(inputs, start, index - start);
                                        block.AddData(data);
                                    }
                                    start = index + 1;
                                    switch (inputs[index].type - 3)
                                    {
                                        case 1:
                                            command = Packets.GeneralCommand.LostFocus;
                                            break;
                                    }
                                    if (command != Packets.GeneralCommand.None)
                                    {
                                        data = Packets.GeneralCmd.Encode(command);
                                        block.AddData(data);
                                    }
                                }
                            }
                            if ((inputs.Length - start) > 0)
                            {
                                data = Packets.Inputs.Encode(inputs, start, inputs.Length - start);
                                block.AddData(data);
                            }
                            data = block.Encode();
                            this.Send(this.mReceiver.Sender, data);
                        }
                    }
                }
                if ((this.mScreen != null) && !this.mScreen.IsDisposed)
                {
                    this.mScreen.CaptureInputs = false;
                }
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.ToString());
            }
        }

        /// <summary>
        /// Sets the given endpoint's port to the control port and sends to its address on that
        /// port; nothing is sent once the control socket has been closed.
        /// </summary>
        private void Send(IPEndPoint aIp, byte[] aData)
        {
            aIp.Port = Common.ControlPort;
            if (this.mControlDataSocket != null)
            {
                this.mControlDataSocket.Client.Send(aData, aData.Length, aIp.Address.ToString(), Common.ControlPort);
            }
        }

        /// <summary>
        /// The view is passed by reference so a StartReceive handler can assign the ScreenView this
        /// client draws into.
        /// </summary>
        public delegate void OnStartReceive(ref ScreenView aScreen);

        /// <summary>
        /// Lets InitRecording re-invoke itself on the view's UI thread and return its result.
        /// </summary>
        private delegate bool delegateInitRecording();
    }
}
