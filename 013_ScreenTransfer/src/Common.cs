using System;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Net;
using System.Net.Sockets;

namespace Common
{
    /// <summary>
    /// A UDP socket and the address it was opened for (a multicast group, this machine's address,
    /// or the sender's address for the control socket).
    /// </summary>
    public class Connection : IDisposable
    {
        private readonly string mIp;
        private readonly UdpClient mClient;

        public Connection(string aIp, UdpClient aClient)
        {
            mIp = aIp;
            mClient = aClient;
        }

        public string Ip
        {
            get { return mIp; }
        }

        public UdpClient Client
        {
            get { return mClient; }
        }

        public void Dispose()
        {
            mClient.Close();
        }
    }
}

namespace ScreenTransfer
{
    /// <summary>How the sender reads the screen: GDI copies it; the mirror driver is not in this build.</summary>
    internal enum CaptureMode
    {
        GDI,
        MirrorDriver
    }

    /// <summary>
    /// Ports, buffer sizes, intervals, qualities and the settings that the client properties set,
    /// shared by the receiver and the sender, and the memory helpers of the bitmap code.
    /// </summary>
    internal static class Common
    {
        /// <summary>Keys of the client property dictionary handed to Client.Start.</summary>
        public enum Properties : short
        {
            ClientMaxFPS = 4,
            UseAutoResize = 11,
            ClientRequestFullUpdateAfterError = 14
        }

        public class Connection : global::Common.Connection
        {
            public Connection(string aIp, UdpClient aClient)
                : base(aIp, aClient)
            {
            }
        }

        /// <summary>The port the screen data is sent to.</summary>
        public static int DataPort = 5470;
        /// <summary>The port the sender reads connect notices and inputs on.</summary>
        public static int ControlPort = 5471;

        /// <summary>Largest UDP datagram the sender makes, RS header included.</summary>
        public const int PacketSize = 1400;
        /// <summary>Data packets per Reed-Solomon part; data and parity packets together stay under 256.</summary>
        public const int MaxPacketsPerEncoding = 100;
        /// <summary>Bytes of the client's block stream buffer, and of a socket's receive buffer.</summary>
        public const int ReceiveBufferSize = 8 * 1024 * 1024;
        /// <summary>Milliseconds between two connect notices while no data arrives.</summary>
        public const int ConnectNoticeInterval = 1000;
        /// <summary>Seconds without data before the client calls the sender again.</summary>
        public const int ReceivingTimeout = 5;

        public static int ClientMaxFPS = 10;
        public static bool UseAutoResize = false;
        public static bool ClientRequestFullUpdateAfterError = true;

        public static CaptureMode CaptureMode = CaptureMode.GDI;
        public static InterpolationMode ResizeInterpolation = InterpolationMode.NearestNeighbor;

        /// <summary>JPEG qualities of the unreliable image, the reliable image and video mode.</summary>
        public static int QualityLow = 30;
        public static int QualityHigh = 80;
        public static int QualityVideo = 40;
        /// <summary>Milliseconds a block must stay unchanged before it is sent in high quality.</summary>
        public static int HighQualityDelay = 1000;
        /// <summary>Milliseconds of large changes that turn video mode on, and of small ones that turn it off.</summary>
        public static int TimeToVideoMode = 2000;
        public static int TimeToFallFromVideoMode = 3000;

        /// <summary>Reads one property; false when the dictionary lacks it.</summary>
        public static bool ReadProperty(Dictionary<short, string> aProperties, short aKey, ref string aValue)
        {
            string value;
            if (aProperties == null || !aProperties.TryGetValue(aKey, out value))
            {
                return false;
            }
            aValue = value;
            return true;
        }

        /// <summary>
        /// A socket for the data port, or for the control port when aControl is set. A listening
        /// socket is bound to that port on every interface and joins aIp when aMulticast is set; any
        /// other socket only sends.
        /// </summary>
        public static UdpClient GetUdpClient(string aIp, bool aListen, bool aMulticast, bool aControl)
        {
            UdpClient client = new UdpClient();
            if (aListen)
            {
                if (aMulticast)
                {
                    client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
                }
                client.Client.ReceiveBufferSize = ReceiveBufferSize;
                client.Client.Bind(new IPEndPoint(IPAddress.Any, aControl ? ControlPort : DataPort));
                if (aMulticast)
                {
                    client.JoinMulticastGroup(IPAddress.Parse(aIp));
                }
            }
            return client;
        }

        /// <summary>MemCpy needs no set-up: Buffer.MemoryCopy does the copy.</summary>
        public static void InitMemCpy()
        {
        }

        public static unsafe void MemCpy(void* aDestination, void* aSource, int aCount)
        {
            Buffer.MemoryCopy(aSource, aDestination, aCount, aCount);
        }

        /// <summary>Compares aCount bytes: 0 when equal, else the sign of the first differing byte pair.</summary>
        public static unsafe int memcmp(byte* aFirst, byte* aSecond, int aCount)
        {
            int i = 0;
            for (; i + 8 <= aCount && *(long*)(aFirst + i) == *(long*)(aSecond + i); i += 8)
            {
            }
            for (; i < aCount; i++)
            {
                if (aFirst[i] != aSecond[i])
                {
                    return aFirst[i] < aSecond[i] ? -1 : 1;
                }
            }
            return 0;
        }
    }
}
