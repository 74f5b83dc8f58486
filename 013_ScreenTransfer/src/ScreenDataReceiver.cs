using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.IO;
using Common;
using ScreenTransfer.Packets;
using Logger;

namespace ScreenTransfer
{
    /// <summary>
    /// Container class for receiving UDP encoded data.
    /// Attach a callback function to handle decoded data.
    /// </summary>
    public class ScreenDataReceiver
    {
        /// <summary>
        /// Callback delegate for users of this class. Raised on data received.
        /// </summary>
        /// <param name="aMasterSequence"></param>
        /// <param name="aData"></param>
        public delegate void OnDataReceived(int aMasterSequence, byte[] aData, int aCount);

        /// <summary>
        /// Callback delegate for users of this class. Raised on data is hopelessly corrupted
        /// (it is impossible to recover missing packets).
        /// </summary>
        public delegate void OnDataCorrupted();

        /// <summary>
        /// Callback delegate for users of this class. Raised on new data stream starts.
        /// </summary>
        public delegate void OnDataStreamActivate();

        private OnDataReceived mOnDataReceived;
        /// <summary>
        /// Called when frame data has been successfully received and decoded.
        /// </summary>
        public event OnDataReceived DataReceived
        {
            add { mOnDataReceived += value; }
            remove { mOnDataReceived -= value; }
        }

        private OnDataCorrupted mOnDataCorrupted;
        /// <summary>
        /// Called when data is corrupted beyond recovery. One cannot decode a valid data block.
        /// </summary>
        public event OnDataCorrupted DataCorrupted
        {
            add { mOnDataCorrupted += value; }
            remove { mOnDataCorrupted -= value; }
        }

        private OnDataStreamActivate mOnDataStreamActivate;
        /// <summary>
        /// Called when new data stream starts.
        /// </summary>
        public event OnDataStreamActivate DataStreamActivated
        {
            add { mOnDataStreamActivate += value; }
            remove { mOnDataStreamActivate -= value; }
        }

        // The 'is running' Flags for threads.
        private bool mRunReceiveHandleThread;
        private bool mRunReceiveThread;

        // Network senders
        private IPEndPoint mSender;
        private IPEndPoint mLastSender;

        // Reed-Solomon encoding/decoding manager
        private RSEncoding mRS;

        // Signal events
        private AutoResetEvent mStartReceive;
        private AutoResetEvent mStartReceiveHandle;

        // Reference to connection to be used
        private Connection mConnection = null;

        // Thread for listening for data
        private Thread mReceive;

        // Thread for handling received data
        private Thread mReceiveHandler;

        // For storing incomplete packets.
        private class PacketListWithAge : List<RSEncoding.Packet>
        {
            /// <summary>
            /// DateTime.MinValue marks a list that has no age set.
            /// </summary>
            public DateTime Age;
            public PacketListWithAge()
            {
                Age = DateTime.MinValue;
            }
        };

        /// <summary>
        /// For storing info about packet loss events.
        /// Will arrive with data callbacks as a parameter.
        /// </summary>
        public class PacketLossInfo
        {
            public int MasterSequence;
            public SortedDictionary<int, int> LostCounts;
            public bool AllLost;

            /// <summary>
            /// AllLost starts false and LostCounts starts empty.
            /// </summary>
            public PacketLossInfo(int aMasterSequence)
            {
                MasterSequence = aMasterSequence;
                LostCounts = new SortedDictionary<int, int>();
                AllLost = false;
            }
        };

        /// <summary>
        /// RS encoded entity
        /// </summary>
        private class PacketList
        {
            // All packets have the same master sequence
            public int MasterSequence;

            // This dictionary is indexed by part number.
            public SortedDictionary<int, List<RSEncoding.Packet>> Parts;

            /// <summary>
            /// An empty list is never decodable, since both checks need at least one part.
            /// </summary>
            public PacketList(int aMasterSequence)
            {
                MasterSequence = aMasterSequence;
                Parts = new SortedDictionary<int, List<RSEncoding.Packet>>();
            }

            /// <summary>
            /// Packets are grouped by part number; duplicates are not filtered and are all handed
            /// to the decoder.
            /// </summary>
            public void Add(RSEncoding.Packet p)
            {
                if (!Parts.ContainsKey(p.PartNum))
                {
                    Parts.Add(p.PartNum, new List<RSEncoding.Packet>());
                }

                var packetList = Parts[p.PartNum];
                packetList.Add(p);
            }

            /// <summary>
            /// This property is used to see whether all packets for decoding are received.
            /// </summary>
            public bool IsEasilyDecodable
            {
                get
                {
                    var iter = Parts.GetEnumerator();
                    if (iter.MoveNext())
                    {
                        // A frame is only complete when packets from every part are present; the
                        // part count is taken from the first packet of the first part.
                        if (Parts.Count == iter.Current.Value[0].PartsTotal)
                        {
                            foreach (var part in Parts.Values)
                            {
                                int countData = 0;
                                foreach (var packet in part)
                                {
                                    if (packet.Parity == 0)
                                    {
                                        ++countData;
                                    }
                                }
                                // Only non-parity packets are counted here, so this is true only
                                // when every part has all its data packets without needing
                                // Reed-Solomon recovery.
                                if (countData < part[0].DataCount)
                                {
                                    return false;
                                }
                            }

                            return true;
                        }
                    }

                    return false;
                }
            }

            // Calculation is very time consuming (it is called regularly).
            public bool IsDecodable
            {
                get
                {
                    var iter = Parts.GetEnumerator();
                    if (iter.MoveNext())
                    {
                        if (Parts.Count == iter.Current.Value[0].PartsTotal)
                        {
                            // If the packet list contains packets from all parts, 
                            // let's check if we have all the required packets that it takes to decode the frame.
                            // Notice that we don't need all available packets, we are using Reed-Solomon!
                            foreach (var part in Parts.Values)
                            {
                                // Any DataCount packets of a part, data or parity, are enough to
                                // rebuild that part.
                                if (part.Count < part[0].DataCount)
                                {
                                    return false;
                                }
                            }

                            // PacketList is decodable successfully!
                            return true;
                        }
                    }

                    // PacketList if not decodable, still waiting for some packets.
                    return false;
                }
            }

            public List<RSEncoding.Packet> GetAllPackets()
            {
                var res = new List<RSEncoding.Packet>();
                foreach (var l in Parts.Values)
                {
                    res.AddRange(l);
                }
                return res;
            }
        };

        // For storing incomplete packet item.
        private class IncompleteItem
        {
            public PacketList packets;
            public int lastSequence;
            public bool isCritical;

            /// <summary>
            /// Reset returns to this starting sequence, not to the last decoded one.
            /// </summary>
            int initialSequence = 0;

            public IncompleteItem(int seq, bool critical)
            {
                initialSequence = seq;
                lastSequence = seq;
                isCritical = critical;

                Reset();
            }

            public void Reset()
            {
                lastSequence = initialSequence;

                packets = new PacketList(lastSequence);
            }
        };

        // Incomplete packets used by processed thread only
        private IncompleteItem[] mIncomplete;

        // Packets storing until all packets are available to decode with Reed-Solomon
        private SortedDictionary<int, PacketListWithAge> mEncodedPackets;

        // List for already decoded packets to identify late packets
        private List<int> mListDecoded;

        private List<byte[]> mReceivedPackets;

        // Variables for record mode
        FileStream mRecordFile;
        bool mRecord;
        bool mPlayRecord;
        DateTime mRecordStartTime;

        /// <summary>
        /// Constructor
        /// </summary>
        public ScreenDataReceiver()
        {
            mSender = null;

            mRunReceiveThread = false;
            mRunReceiveHandleThread = false;

            mStartReceive = new AutoResetEvent(false);
            mStartReceiveHandle = new AutoResetEvent(false);

            mConnection = null;

            mRS = new RSEncoding(Common.MaxPacketsPerEncoding);

            mRecord = false;
            mPlayRecord = false;
            mRecordFile = null;
        }

        /// <summary>
        /// Start connection.
        /// </summary>
        /// <param name="aConnection">TCP connection for exchanging protocol info</param>
        public void Start(Connection aConnection)
        {
            // A second Start while a connection is set is ignored; Stop must clear it first.
            if (mConnection != null)
            {
                return;
            }

            if (aConnection == null)
            {
                return;
            }

            mConnection = aConnection;
            InitStart();
        }

        public void Start(string aRecordFile)
        {
            // Playback reads an existing recording; the file must exist or FileStream throws.
            mRecordFile = new FileStream(aRecordFile, FileMode.Open);
            mPlayRecord = true;
            mRecordStartTime = DateTime.Now;
            mConnection = null;
            InitStart();
        }

        private void InitStart()
        {
            mSender = null;
            // Init storage for receive packets.
            mEncodedPackets = new SortedDictionary<int, PacketListWithAge>();

            // Create list with done master sequences
            mListDecoded = new List<int>();

            // Init buffer for receiving
            mReceivedPackets = new List<byte[]>();

            // Set process flag
            mRunReceiveHandleThread = true;

            // Create Processing thread
            mReceiveHandler = new Thread(this.ReceiveHandleProc);
            // The handler is a foreground thread, so it keeps the process alive until Stop clears
            // its flag.
            mReceiveHandler.IsBackground = false;
            mReceiveHandler.Start();

            // Set process flag
            mRunReceiveThread = true;

            // Create Receive thread
            mReceive = new Thread(this.ReceiveProc);
            // Communication thread has high priority.
            mReceive.Priority = ThreadPriority.Highest;
            // The receive thread is a background thread and does not keep the process alive on its
            // own.
            mReceive.IsBackground = true;
            mReceive.Start();

            // Start channel
            mStartReceive.Set();
        }

        /// <summary>
        /// Stop service.
        /// </summary>
        public void Stop()
        {
            // Close receive thread.
            if (mRunReceiveThread)
            {
                mRunReceiveThread = false;

                if (mReceive != null)
                {
                    // Each thread gets 200 ms to leave its loop after its flag is cleared before
                    // Abort is used.
                    if (!mReceive.Join(200))
                    {
                        Logging.LogWarning("Screen_Client", "Receive thread did not terminate in time. Abort.");
                        try
                        {
                            mReceive.Abort();
                        }
                        catch (Exception ex)
                        {
                            System.Diagnostics.Trace.WriteLine(ex.ToString());
                        }
                    }
                }

                mReceive = null;
            }

            if (mRunReceiveHandleThread)
            {
                mRunReceiveHandleThread = false;

                if (mReceiveHandler != null)
                {
                    if (!mReceiveHandler.Join(200))
                    {
                        Logging.LogWarning("Screen_Client", "Packet handler thread did not terminate in time. Abort.");
                        try
                        {
                            mReceiveHandler.Abort();
                        }
                        catch (Exception ex)
                        {
                            System.Diagnostics.Trace.WriteLine(ex.ToString());
                        }
                    }
                }

                mReceiveHandler = null;
            }

            // Close and Dispose errors are swallowed so Stop always clears the connection.
            if(mConnection != null)
            {
                try
                {
                    mConnection.Client.Close();
                    mConnection.Dispose();
                }
                catch(Exception)
                {

                }
                mConnection = null;
            }
        }

        /// <summary>
        /// IP string of data source
        /// </summary>
        public string ReceivingIp
        {
            // Throws if no connection is set, which includes playback mode and after Stop.
            get { return mConnection.Ip; }
        }

        /// <summary>
        /// IP structure of the data sender
        /// </summary>
        public IPEndPoint Sender
        {
            get { return mSender; }
        }

        public void StartRecord(string aPath)
        {
            // Make record file name unique according to the system timestamp
            string file = aPath;

            // Create unique file name representing record date/time
            string strDate = System.DateTime.Now.ToShortDateString();
            // Characters that commonly appear as date and time separators are replaced with dots
            // so the stamp can be used in a file name.
            strDate = strDate.Replace(':', '.');
            strDate = strDate.Replace('/', '.');
            strDate = strDate.Replace('-', '.');
            
            // Milliseconds are added so two recordings started within the same second get
            // different names.
            string strTime = System.DateTime.Now.ToLongTimeString() + "." + System.DateTime.Now.Millisecond;
            strTime = strTime.Replace(':', '.');
            strTime = strTime.Replace('/', '.');
            strTime = strTime.Replace('-', '.');

            string fileName = strDate + "_" + strTime + ".record";

            // Make sure fileName does not have invalid characters and eliminate if it has them
            char[] invalidFileNameChars = Path.GetInvalidFileNameChars();
            foreach (char ch in invalidFileNameChars)
            {
                if (fileName.IndexOf(ch) != -1)
                {
                    fileName = fileName.Replace(ch, '_');
                }
            }
            
            // Create record folder if it is not exist.
            Directory.CreateDirectory(file);
            
            // Create record file
            mRecordFile = new FileStream(file + fileName, FileMode.Create);

            // Save the system time when the record time is started
            mRecordStartTime = DateTime.Now;
            mRecord = true;
        }

        /// <summary>
        /// Stops listening
        /// </summary>
        public void StopRecord()
        {
            // Cleared before the file is closed, so the handler thread stops starting new writes.
            mRecord = false;
            if (mRecordFile != null)
            {
                // Closed under the same lock that WriteRecordFile takes, so a write in progress
                // completes first.
                lock (mRecordFile)
                {
                    mRecordFile.Flush();
                    mRecordFile.Close();
                }

                mRecordFile = null;
            }
        }

        #region Thread functions

        /// <summary>
        /// Function to run in thread to receive data from client.
        /// </summary>
        void ReceiveProc()
        {
            try
            {
                byte[] packetData = null;

                byte[] tmpBuffer = null;

                if (mPlayRecord)
                {
                    // Only playback needs this buffer; it must hold a block header plus the
                    // largest recorded packet.
                    tmpBuffer = new byte[Common.ReceiveBufferSize];
                }

                while (mRunReceiveThread)
                {
                    try
                    {
                        // Blocking wait for now for something to happen on receive
                        if (mPlayRecord)
                        {
                            try
                            {
                                // In playback a null result or any read error ends the thread,
                                // which marks the end of the recording.
                                packetData = ReadRecordFile(tmpBuffer);

                                if (packetData == null)
                                {
                                    break;
                                }
                            }
                            catch (Exception)
                            {
                                break;
                            }
                        }
                        else
                        {
                            // Polls Available instead of blocking in Receive, so the loop can see
                            // the running flag drop within about 5 ms.
                            if (mConnection.Client.Available == 0)
                            {
                                Thread.Sleep(5);
                                continue;
                            }

                            // Receive fills mSender, which the handler thread later compares with
                            // mLastSender to detect a new stream.
                            packetData = mConnection.Client.Receive(ref mSender);
                        }

                        lock (mReceivedPackets)
                        {
                            mReceivedPackets.Add(packetData);
                        }

                        mStartReceiveHandle.Set();
                    }
                    catch (SocketException ex)
                    {
                        System.Diagnostics.Trace.WriteLine("Error: " + ex.ToString());

                        // Break connection
                        mConnection = null;
                    }
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.WriteLine(ex.ToString());
            }
        }

        /// <summary>
        /// Process received packets and play as much as you can.
        /// </summary>
        void ReceiveHandleProc()
        {
            // Init incomplete packet info.
            mIncomplete = new IncompleteItem[2];
            // The non-critical slot starts at int.MinValue so its window check never resets on the
            // first negative sequence; the critical slot starts at 0.
            mIncomplete[0] = new IncompleteItem(int.MinValue, false);
            mIncomplete[1] = new IncompleteItem(0, true);

            // The first critical data block after a stream start is not checked for missing predecessors.
            bool firstCritical = true;

            while (mRunReceiveHandleThread)
            {
                // The 50 ms timeout lets the loop notice the cleared running flag even when no
                // packets arrive.
                if (mStartReceiveHandle.WaitOne(50, false))
                {
                    try
                    {
                        // Drains until the queue is empty, because one signal of the auto-reset
                        // event can stand for several packets added before the wait returned.
                        while (true)
                        {
                            byte[][] packetArray;

                            lock (mReceivedPackets)
                            {
                                if (mReceivedPackets.Count == 0)
                                {
                                    break;
                                }

                                // The whole queue is taken at once and the lock released before
                                // decoding, so the receive thread is only blocked for the copy.
                                packetArray = mReceivedPackets.ToArray();
                                mReceivedPackets.Clear();
                            }

                            foreach (byte[] packetData in packetArray)
                            {
                                if (packetData == null)
                                    continue;

                                // For testing purpose only.
                                // The info of packets will be compared with the one in record file.
                                if (mRecord)
                                {
                                    WriteRecordFile(packetData);
                                }

                                RSEncoding.Packet packet = new RSEncoding.Packet();
                                // A return of -1 means the buffer did not hold a readable packet;
                                // such packets are skipped without affecting any buffered state.
                                int pSizeIncludingHeader = mRS.ReadPacket(packetData, 0, packetData.Length, ref packet);
                                if (pSizeIncludingHeader == -1)
                                {
                                    // Handle receive error
                                    continue;
                                }

                                IncompleteItem incomplete;
                                // Negative master sequences go to the non-critical slot and
                                // non-negative ones to the critical slot; each slot keeps its own
                                // last sequence and its own packet list.
                                if (packet.MasterSequence < 0)
                                {
                                    incomplete = mIncomplete[0];
                                }
                                else
                                {
                                    incomplete = mIncomplete[1];
                                }

                                int masterSeqNum = packet.MasterSequence;

                                #region Buffer maintenance

                                // Check buffered masters    
                                int savedSequence;
                                // Keeps a window of 8 sequences below the last decoded one; a
                                // packet older than that is treated as the start of a new stream.
                                // For lastSequence 100 the window starts at 92, so sequence 91
                                // triggers a reset. The guard stops the subtraction from wrapping
                                // below int.MinValue.
                                if (incomplete.lastSequence > (int.MinValue + 8))
                                {
                                    savedSequence = incomplete.lastSequence - 8;
                                }
                                else
                                {
                                    savedSequence = int.MinValue;
                                }

                                // A reset happens on the first packet, when the sender endpoint
                                // changes, or when a sequence falls below the window. All buffers
                                // and the decoded list are cleared, so late packets of the old
                                // stream cannot mix with the new one.
                                if (mLastSender == null || !mSender.Equals(mLastSender)
                                    || masterSeqNum < savedSequence)
                                {
                                    mIncomplete[0].Reset();
                                    mIncomplete[1].Reset();

                                    lock (mListDecoded)
                                    {
                                        mListDecoded.Clear();
                                        // Set under the same lock as the clear, so the next
                                        // decodable critical block is not checked against
                                        // predecessors that belong to a previous stream.
                                        firstCritical = true;
                                    }

                                    lock (mEncodedPackets)
                                    {
                                        mEncodedPackets.Clear();
                                    }
                                    mLastSender = mSender;

                                    // New data stream activated!
                                    if (mOnDataStreamActivate != null)
                                    {
                                        mOnDataStreamActivate();
                                    }
                                }

                                #endregion Buffer maintenance

                                // Add packet to the packet list
                                bool checkForCorruption = false;
                                bool processData = false;
                                lock (mListDecoded)
                                {
                                    // Packets of a master sequence that was already decoded arrive
                                    // late and are dropped, so each sequence is passed to
                                    // ProcessData at most once.
                                    if (!mListDecoded.Contains(masterSeqNum))
                                    {
                                        // Only one master sequence per slot is collected at a
                                        // time; a packet with a different sequence throws away the
                                        // packets gathered so far for the previous one.
                                        if (incomplete.packets.MasterSequence != masterSeqNum)
                                        {
                                            incomplete.packets = new PacketList(masterSeqNum);
                                        }

                                        incomplete.packets.Add(packet);

                                        // Save last sequence
                                        if (incomplete.packets.IsDecodable)
                                        {
                                            // For critical packets, check if we have all the previous packets played...
                                            if (incomplete.isCritical)
                                            {
                                                if (firstCritical)
                                                {
                                                    firstCritical = false;
                                                }
                                                else
                                                {
                                                    // If some previous packets were lost and are were not decoded too!
                                                    if (!mListDecoded.Contains(masterSeqNum - 1))
                                                    {
                                                        checkForCorruption = true;
                                                    }
                                                }
                                            }

                                            incomplete.lastSequence = masterSeqNum;

                                            // Sequences are added and never removed except on a
                                            // stream reset, so this list grows for the life of a
                                            // stream.
                                            mListDecoded.Add(masterSeqNum);

                                            // Flag for data processing
                                            processData = true;
                                        }
                                    }
                                }
                                // Data is hopelessly corrupted (irrecoverable)
                                if (checkForCorruption && mOnDataCorrupted != null)
                                {
                                    mOnDataCorrupted();
                                }

                                // Attempt decoding
                                if (processData)
                                {
                                    ProcessData(incomplete.packets);
                                }
                            }
                        }
                    }
                    catch (SocketException ex)
                    {
                        System.Diagnostics.Trace.WriteLine("Error: " + ex.ToString());

                        // Break connection
                        mConnection = null;
                    }
                }
            }
        }

        /// <summary>
        /// Check packet info dictionary for possibility of corruption
        /// </summary>
        /// <returns>true if corruption is found, false if all data good</returns>
        bool CheckForCorruption(SortedDictionary<int, PacketList> encodedPackets, int lastKnownSequence)
        {
            bool retVal = false;

            List<int> toRemove = new List<int>();
            // Use keys, not values - this way we also catch timeouts.
            foreach (int masterSequence in encodedPackets.Keys)
            {
                if (masterSequence <= lastKnownSequence)
                {
                    retVal = true;
                    toRemove.Add(masterSequence);
                }
            }

            foreach (int masterSequence in toRemove)
            {
                encodedPackets.Remove(masterSequence);
            }

            return retVal;
        }

        /// <summary>
        /// Process packet data.  Invoke callbacks.
        /// </summary>
        /// <param name="list"></param>
        void ProcessData(PacketList list)
        {
            // A null or empty result means the frame could not be decoded, and no event is raised
            // for it.
            byte[] data = mRS.UnsafeDecode(list.GetAllPackets());

            if (data != null && data.Length > 0)
            {
                if (mOnDataReceived != null)
                {
                    mOnDataReceived(list.MasterSequence, data, data.Length);
                }
            }
        }
        #endregion Thread functions

        private void WriteRecordFile(byte[] data)
        {
            // Each block stores the milliseconds since recording started; playback uses this to
            // restore the timing.
            RecordBlock block = new RecordBlock((int)(System.DateTime.Now - mRecordStartTime).TotalMilliseconds);
            block.AddData(data);

            byte[] encodeData = block.Encode();

            // Locked on the stream so StopRecord cannot close the file in the middle of a write.
            FileStream recordFile = mRecordFile;
            if (recordFile == null)
            {
                return;
            }
            lock (recordFile)
            {
                if (!recordFile.CanWrite)
                {
                    return;
                }
                // Write into the file
                recordFile.Write(encodeData, 0, encodeData.Length);
                // Flushed after every block so the recording is usable even if the process ends
                // without StopRecord.
                recordFile.Flush();
            }
        }

        /// <summary>
        /// Read packet data from record file
        /// </summary>
        /// <param name="tmpBuffer">Buffer for temporary data inclduing the length of packet data</param>
        /// <returns>packet data</returns>
        private byte[] ReadRecordFile(byte[] tmpBuffer)
        {
            byte[] data = null;

            int retLen = 0;

            // Playback uses a fixed placeholder endpoint so the sender comparison does not reset
            // the stream on each packet.
            mSender = new IPEndPoint(0, 1);

            // Read length of block.
            retLen = mRecordFile.Read(tmpBuffer, 0, RecordBlock.HeaderLen);
            if(retLen != 0)
            {
                // get length of data block
                int dataLength = RecordBlock.PeekLength(tmpBuffer, 0, RecordBlock.HeaderLen);
                
                // Read data block
                retLen = mRecordFile.Read(tmpBuffer, RecordBlock.HeaderLen, dataLength);
                if(retLen != 0)
                {
                    int timeStamp = 0;
                    int length = 0;
                    data = new byte[dataLength];
                    // decode data and timestamp
                    RecordBlock.Decode(tmpBuffer, 0, dataLength + RecordBlock.HeaderLen, ref timeStamp, ref data, ref length);

                    // Wait until the block's recorded time has elapsed
                    if (timeStamp > (DateTime.Now - mRecordStartTime).TotalMilliseconds)
                    {
                        Thread.Sleep(timeStamp - (int)(DateTime.Now - mRecordStartTime).TotalMilliseconds);
                    }
                }
            }

            return data;
        }
        
        
    }
}
