using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using ScreenTransfer.Packets;
using Xunit;

namespace ScreenTransfer.Tests
{
    // Tests that show windows to capture, or use the ports in Common, run one at a time.
    [CollectionDefinition("Screen", DisableParallelization = true)]
    public class ScreenCollection
    {
    }

    /// <summary>
    /// The student side on the loopback, as the sender stand-in does it: a small window to capture
    /// with ScreenCapture, a socket sending to Common.DataPort and one reading Common.ControlPort
    /// (both ports chosen free).
    /// </summary>
    internal sealed class TestSender : IDisposable
    {
        public static readonly Rectangle Area = new Rectangle(1100, 850, 100, 70);

        public readonly ScreenCapture Capture = new ScreenCapture(32);
        public readonly Panel Left = new Panel { Bounds = new Rectangle(0, 0, 50, 70) };
        public readonly Panel Right = new Panel { Bounds = new Rectangle(50, 0, 50, 70) };
        public readonly UdpClient Control;
        private readonly Form mWindow = new Form { FormBorderStyle = FormBorderStyle.None, StartPosition = FormStartPosition.Manual, ShowInTaskbar = false };
        private readonly UdpClient mData = new UdpClient();
        private readonly RSEncoding mRS = new RSEncoding(Common.MaxPacketsPerEncoding);
        private readonly byte[] mBuffer = new byte[4 * 1024 * 1024];
        private int mBlockSequence;

        public TestSender(bool aShowWindow)
        {
            Common.DataPort = FreePort();
            Common.ControlPort = FreePort();
            Control = Common.GetUdpClient(null, true, false, true);
            Control.Client.ReceiveTimeout = 15000;
            mWindow.Controls.Add(Left);
            mWindow.Controls.Add(Right);
            if (aShowWindow)
            {
                mWindow.Bounds = Area;
                mWindow.Show();
                mWindow.Bounds = Area;
            }
        }

        private static int FreePort()
        {
            using (UdpClient u = new UdpClient(0))
            {
                return ((IPEndPoint)u.Client.LocalEndPoint).Port;
            }
        }

        public void Dispose()
        {
            mWindow.Dispose();
            Control.Close();
            mData.Close();
            Capture.Dispose();
        }

        public void Paint(Color aLeft, Color aRight)
        {
            Left.BackColor = aLeft;
            Right.BackColor = aRight;
            Pump(300);
        }

        public static void Pump(int aMilliseconds)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (watch.ElapsedMilliseconds < aMilliseconds)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        /// <summary>Captures the window and compresses the changed blocks (all of them when aFull) as the low-quality image.</summary>
        public byte[] Frame(bool aFull, out bool aFullUpdate)
        {
            if (aFull)
            {
                Capture.DoFullUpdate(true);
            }
            Capture.CaptureScreenChanges(Area, Area);
            int used;
            Capture.CompressLowQuality(mBuffer, 0, mBuffer.Length, out used, out aFullUpdate);
            byte[] image = new byte[used];
            Buffer.BlockCopy(mBuffer, 0, image, 0, used);
            return image;
        }

        /// <summary>The data of an update set: screen info, the image, the cursor and the end.</summary>
        public byte[] Set(byte[] aImage, bool aFullUpdate)
        {
            MemoryStream set = new MemoryStream();
            List<byte[]> packets = new List<byte[]> { ScreenInfo.Encode((short)Area.Left, (short)Area.Top, (short)Area.Width, (short)Area.Height, 0, 100) };
            if (aImage.Length > 0)
            {
                packets.Add(ImgData.Encode(0, aImage, 0, aImage.Length));
            }
            packets.Add(CursorPosition.Encode(-1, -1));
            packets.Add(EndUpdate.Encode(aFullUpdate));
            foreach (byte[] packet in packets)
            {
                DataBlock block = new DataBlock(mBlockSequence++);
                block.AddData(packet);
                byte[] data = block.Encode();
                set.Write(data, 0, data.Length);
            }
            return set.ToArray();
        }

        public List<byte[]> Packets(int aSequence, byte[] aData, int aParityPercent)
        {
            return mRS.Encode(aSequence, aData, 0, aData.Length, aParityPercent);
        }

        public void Send(IEnumerable<byte[]> aPackets)
        {
            foreach (byte[] packet in aPackets)
            {
                mData.Send(packet, packet.Length, new IPEndPoint(IPAddress.Loopback, Common.DataPort));
            }
        }

        /// <summary>Sends a whole update set of the window under aSequence.</summary>
        public void SendFrame(int aSequence, bool aFull)
        {
            bool fullUpdate;
            byte[] image = Frame(aFull, out fullUpdate);
            Send(Packets(aSequence, Set(image, fullUpdate), 10));
        }

        /// <summary>The data of the next block that reaches the control port.</summary>
        public byte[] ReceiveControl()
        {
            IPEndPoint from = null;
            byte[] datagram = Control.Receive(ref from);
            int sequence = 0, length = 0;
            byte[] data = null;
            DataBlock.Decode(datagram, 0, datagram.Length, ref sequence, ref data, ref length);
            return data;
        }

        /// <summary>Reads the control port until a connect notice of aType comes.</summary>
        public void WaitNotice(ConnectNoticeType aType)
        {
            while (true)
            {
                byte[] data = ReceiveControl();
                ConnectNoticeType type;
                string ip;
                short width, height;
                if (data[0] == PacketType.ConnectNotice)
                {
                    ConnectNotice.Decode(data, 0, data.Length, out type, out ip, out width, out height);
                    if (type == aType)
                    {
                        Assert.Equal("127.0.0.1", ip);
                        return;
                    }
                }
            }
        }

        /// <summary>Polls aCondition for up to ten seconds, pumping the window's messages.</summary>
        public static bool Within(Func<bool> aCondition)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (watch.ElapsedMilliseconds < 30000)
            {
                if (aCondition())
                {
                    return true;
                }
                Pump(100);
            }
            return false;
        }

        public static void AssertNear(Color aExpected, Color aColor)
        {
            Assert.True(Near(aColor, aExpected), aColor + " is not near " + aExpected);
        }

        public static bool Near(Color aColor, Color aExpected)
        {
            return Math.Abs(aColor.R - aExpected.R) < 48 && Math.Abs(aColor.G - aExpected.G) < 48 && Math.Abs(aColor.B - aExpected.B) < 48;
        }
    }
}
