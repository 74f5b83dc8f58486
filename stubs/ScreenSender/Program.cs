// Stand-in for the student program, the sending side of ScreenTransfer that the suite does not
// hold. It listens on the control port; a hello notice makes it capture this display with
// ScreenCapture and send it to the address in the notice, as ScreenDataReceiver and Client read
// it: every frame an unreliable set (negative master sequences) with the low-quality changes and
// the cursor, and a reliable set (sequences from 0) when blocks are due in high quality. A full
// update notice marks every block, bye stops the sending. Inputs and commands from the receiver's
// view are shown in its window and on standard output, not replayed.
//
//   ScreenSender.exe [--parity PERCENT] [--drop N] [--gap N]
//
// --parity sets the parity packets per part (default 10), --drop N drops one packet of every Nth
// set (rebuilt from parity), --gap N leaves out every Nth reliable set (the receiver sees a gap).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Input;
using ScreenTransfer.Packets;

namespace ScreenTransfer
{
    internal class ScreenSender : Form
    {
        private readonly Label mClock = new Label();
        private readonly TextBox mLog = new TextBox();
        private readonly RSEncoding mRS = new RSEncoding(Common.MaxPacketsPerEncoding);
        private readonly UdpClient mDataSocket = Common.GetUdpClient(null, false, false, false);
        private readonly int mParityPercent = 10;
        private readonly int mDropEvery;
        private readonly int mGapEvery;
        private volatile IPEndPoint mTarget;
        private volatile bool mFullUpdate;
        private int mLowSequence = int.MinValue;
        private int mHighSequence;
        private int mBlockSequence;
        private int mSetCount;

        [STAThread]
        private static void Main(string[] args)
        {
            Application.Run(new ScreenSender(args));
        }

        private ScreenSender(string[] args)
        {
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                int value = int.Parse(args[i + 1]);
                switch (args[i])
                {
                    case "--parity": mParityPercent = value; break;
                    case "--drop": mDropEvery = value; break;
                    case "--gap": mGapEvery = value; break;
                }
            }
            Text = "Student screen (sender stand-in)";
            Bounds = new Rectangle(0, 0, 640, 480);
            mClock.Dock = DockStyle.Top;
            mClock.Height = 90;
            mClock.Font = new Font(FontFamily.GenericSansSerif, 40, FontStyle.Bold);
            mLog.Dock = DockStyle.Fill;
            mLog.Multiline = true;
            mLog.Font = new Font(FontFamily.GenericMonospace, 11);
            Controls.Add(mLog);
            Controls.Add(mClock);
            System.Windows.Forms.Timer clock = new System.Windows.Forms.Timer { Interval = 100, Enabled = true };
            clock.Tick += (s, e) => mClock.Text = DateTime.Now.ToString("HH:mm:ss.f");
            Start(ControlProc);
            Start(SendProc);
        }

        private static void Start(ThreadStart aProc)
        {
            new Thread(aProc) { IsBackground = true }.Start();
        }

        private void Show(string aLine)
        {
            Console.WriteLine(aLine);
            if (IsHandleCreated)
                BeginInvoke(new MethodInvoker(() => mLog.AppendText(aLine + Environment.NewLine)));
        }

        private void ControlProc()
        {
            UdpClient control = Common.GetUdpClient(null, true, false, true);
            IPEndPoint from = null;
            while (true)
            {
                byte[] datagram = control.Receive(ref from);
                int sequence = 0, length = 0;
                byte[] data = null;
                try
                {
                    DataBlock.Decode(datagram, 0, datagram.Length, ref sequence, ref data, ref length);
                    for (int pos = 0; pos < length;)
                    {
                        switch (data[pos])
                        {
                            case PacketType.ConnectNotice:
                                ConnectNoticeType type;
                                string ip;
                                short width, height;
                                pos += ConnectNotice.Decode(data, pos, length - pos, out type, out ip, out width, out height);
                                Notice(type, ip, width, height);
                                break;
                            case PacketType.Inputs:
                                INPUT[] inputs;
                                pos += Inputs.Decode(data, pos, length - pos, out inputs);
                                foreach (INPUT input in inputs)
                                {
                                    Show(Describe(input));
                                }
                                break;
                            case PacketType.GeneralCmd:
                                GeneralCommand command;
                                pos += GeneralCmd.Decode(data, pos, length - pos, out command);
                                Show("command " + command);
                                break;
                            default:
                                throw new InvalidDataException("Unknown packet " + data[pos]);
                        }
                    }
                }
                catch (InvalidDataException e)
                {
                    Show("bad control data from " + from + ": " + e.Message);
                }
            }
        }

        private void Notice(ConnectNoticeType aType, string aIp, short aWidth, short aHeight)
        {
            if (aType == ConnectNoticeType.Bye)
            {
                mTarget = null;
            }
            else if (aType == ConnectNoticeType.FullUpdate)
            {
                mFullUpdate = true;
            }
            else if (mTarget == null)
            {
                mTarget = new IPEndPoint(IPAddress.Parse(aIp), Common.DataPort);
            }
            Show("notice " + aType + " to " + aIp + ", receiver screen " + aWidth + "x" + aHeight);
        }

        private static string Describe(INPUT aInput)
        {
            if (aInput.type == Constants.INPUT_KEYBOARD)
            {
                return "key " + ((aInput.ki.dwFlags & Constants.KEYEVENTF_KEYUP) != 0 ? "up " : "down ") + (Keys)aInput.ki.wVk;
            }
            Rectangle screen = User32.GetPrimaryDisplayRect();
            return "mouse flags 0x" + aInput.mi.dwFlags.ToString("x4") + " at "
                + (int)((double)aInput.mi.dx / int.MaxValue * screen.Width) + ","
                + (int)((double)aInput.mi.dy / int.MaxValue * screen.Height) + " data " + aInput.mi.mouseData;
        }

        private void SendProc()
        {
            ScreenCapture capture = new ScreenCapture(32);
            byte[] buffer = new byte[Common.ReceiveBufferSize];
            Stopwatch frame = Stopwatch.StartNew();
            while (true)
            {
                Thread.Sleep(100);
                IPEndPoint target = mTarget;
                if (target == null)
                {
                    continue;
                }
                if (mFullUpdate)
                {
                    mFullUpdate = false;
                    capture.DoFullUpdate(false);
                }
                Rectangle area = User32.GetPrimaryDisplayRect();
                capture.CaptureScreenChanges(area, area);
                bool videoMode;
                capture.AutodetectVideoMode(out videoMode);
                int frameTime = (int)frame.ElapsedMilliseconds;
                frame.Restart();

                int used;
                bool fullUpdate;
                capture.CompressLowQuality(buffer, 0, buffer.Length, out used, out fullUpdate);
                SendSet(target, mLowSequence++, 0, buffer, used, fullUpdate, area, frameTime);
                capture.CompressHighQuality(buffer, 0, buffer.Length, out used, out fullUpdate);
                if (used > 0)
                {
                    int sequence = mHighSequence++;
                    if (mGapEvery > 0 && sequence % mGapEvery == mGapEvery - 1)
                    {
                        Show("left out reliable set " + sequence);
                    }
                    else
                    {
                        SendSet(target, sequence, 1, buffer, used, fullUpdate, area, frameTime);
                    }
                }
                capture.ResetChanges();
            }
        }

        private void SendSet(IPEndPoint aTarget, int aSequence, byte aQuality, byte[] aImage, int aUsed, bool aFullUpdate, Rectangle aArea, int aFrameTime)
        {
            MemoryStream set = new MemoryStream();
            AddBlock(set, ScreenInfo.Encode((short)aArea.Left, (short)aArea.Top, (short)aArea.Width, (short)aArea.Height, 0, aFrameTime));
            if (aUsed > 0)
            {
                AddBlock(set, ImgData.Encode(aQuality, aImage, 0, aUsed));
            }
            int x = 0, y = 0;
            GDINative.Capture.CaptureCursor(ref x, ref y);
            AddBlock(set, CursorPosition.Encode(x, y));
            AddBlock(set, EndUpdate.Encode(aFullUpdate));

            List<byte[]> packets = mRS.Encode(aSequence, set.GetBuffer(), 0, (int)set.Length, mParityPercent);
            if (mDropEvery > 0 && packets.Count > 1 && ++mSetCount % mDropEvery == 0)
            {
                packets.RemoveAt(0);
                Show("dropped a packet of set " + aSequence);
            }
            for (int i = 0; i < packets.Count; i++)
            {
                mDataSocket.Send(packets[i], packets[i].Length, aTarget);
                if (i % 64 == 63)
                {
                    Thread.Sleep(1);
                }
            }
        }

        private void AddBlock(MemoryStream aSet, byte[] aPacket)
        {
            DataBlock block = new DataBlock(mBlockSequence++);
            block.AddData(aPacket);
            byte[] data = block.Encode();
            aSet.Write(data, 0, data.Length);
        }
    }
}
