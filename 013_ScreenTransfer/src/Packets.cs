using System;
using System.IO;
using System.Text;
using Input;

namespace ScreenTransfer.Packets
{
    internal enum ConnectNoticeType : byte
    {
        HelloUnicast,
        HelloMulticast,
        FullUpdate,
        Bye
    }

    internal enum GeneralCommand : byte
    {
        None,
        LostFocus
    }

    /// <summary>
    /// The first byte of every packet. Each packet carries its own length, so one data block can
    /// hold several packets back to back.
    /// </summary>
    internal static class PacketType
    {
        public const byte ScreenInfo = 0;
        public const byte Inputs = 1;
        public const byte ImgData = 2;
        public const byte EndUpdate = 3;
        public const byte GeneralCmd = 4;
        public const byte ConnectNotice = 5;
        public const byte CursorPosition = 6;

        /// <summary>Throws unless aCount bytes at aOffset start with aType and hold aLength bytes.</summary>
        public static void Check(byte[] aData, int aOffset, int aCount, byte aType, int aLength)
        {
            if (aCount < aLength || aOffset + aLength > aData.Length || aData[aOffset] != aType)
            {
                throw new InvalidDataException("Packet " + aType + " expected");
            }
        }

        public static BinaryWriter Writer(byte aType)
        {
            BinaryWriter w = new BinaryWriter(new MemoryStream());
            w.Write(aType);
            return w;
        }
    }

    /// <summary>
    /// Frames data in a byte stream: a marker, the sequence number and the length of the data,
    /// then the data. The marker lets the reader find the next block after damaged bytes.
    /// </summary>
    internal class DataBlock
    {
        public const int HeaderLen = 12;
        private const int Marker = 0x4B4C4244;

        private readonly int mSequence;
        private readonly MemoryStream mData = new MemoryStream();

        public DataBlock(int aSequence)
        {
            mSequence = aSequence;
        }

        public void AddData(byte[] aData)
        {
            mData.Write(aData, 0, aData.Length);
        }

        public byte[] Encode()
        {
            byte[] block = new byte[HeaderLen + mData.Length];
            Buffer.BlockCopy(BitConverter.GetBytes(Marker), 0, block, 0, 4);
            Buffer.BlockCopy(BitConverter.GetBytes(mSequence), 0, block, 4, 4);
            Buffer.BlockCopy(BitConverter.GetBytes((int)mData.Length), 0, block, 8, 4);
            mData.Position = 0;
            mData.Read(block, HeaderLen, (int)mData.Length);
            return block;
        }

        /// <summary>The data length of the block at aOffset, or -1 where no block header stands.</summary>
        public static int PeekLength(byte[] aBuffer, int aOffset, int aCount)
        {
            if (aCount < HeaderLen || BitConverter.ToInt32(aBuffer, aOffset) != Marker)
            {
                return -1;
            }
            return BitConverter.ToInt32(aBuffer, aOffset + 8);
        }

        /// <summary>
        /// Moves the first block marker found at or after aStart to the front of the buffer and
        /// shortens aCount by the bytes dropped. Without a marker, all but the last bytes (the
        /// start of a marker still to come) are dropped. True when the buffer changed.
        /// </summary>
        public static bool FindNext(ref byte[] aBuffer, ref int aCount, int aStart)
        {
            int drop = Math.Max(aStart, aCount - 3);
            for (int i = aStart; i + 4 <= aCount; i++)
            {
                if (BitConverter.ToInt32(aBuffer, i) == Marker)
                {
                    drop = i;
                    break;
                }
            }
            if (drop <= 0)
            {
                return false;
            }
            aCount -= drop;
            Buffer.BlockCopy(aBuffer, drop, aBuffer, 0, aCount);
            return true;
        }

        /// <summary>Reads the block at aOffset; returns the bytes it takes, header included.</summary>
        public static int Decode(byte[] aBuffer, int aOffset, int aCount, ref int aSequence, ref byte[] aData, ref int aLength)
        {
            int length = PeekLength(aBuffer, aOffset, aCount);
            if (length < 0 || HeaderLen + length > aCount)
            {
                throw new InvalidDataException("No whole data block");
            }
            aSequence = BitConverter.ToInt32(aBuffer, aOffset + 4);
            aData = new byte[length];
            Buffer.BlockCopy(aBuffer, aOffset + HeaderLen, aData, 0, length);
            aLength = length;
            return HeaderLen + length;
        }
    }

    /// <summary>A received packet in a .record file: a data block whose sequence holds the milliseconds since recording began.</summary>
    internal class RecordBlock : DataBlock
    {
        public RecordBlock(int aTimeStamp)
            : base(aTimeStamp)
        {
        }
    }

    /// <summary>Where and how big the sent screen is, and the milliseconds since the previous frame.</summary>
    internal static class ScreenInfo
    {
        private const int Length = 14;

        public static byte[] Encode(short aLeft, short aTop, short aWidth, short aHeight, byte aFlags, int aFrameTime)
        {
            BinaryWriter w = PacketType.Writer(PacketType.ScreenInfo);
            w.Write(aLeft);
            w.Write(aTop);
            w.Write(aWidth);
            w.Write(aHeight);
            w.Write(aFlags);
            w.Write(aFrameTime);
            return ((MemoryStream)w.BaseStream).ToArray();
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, out short aLeft, out short aTop, out short aWidth, out short aHeight, out byte aFlags, out int aFrameTime)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.ScreenInfo, Length);
            aLeft = BitConverter.ToInt16(aData, aOffset + 1);
            aTop = BitConverter.ToInt16(aData, aOffset + 3);
            aWidth = BitConverter.ToInt16(aData, aOffset + 5);
            aHeight = BitConverter.ToInt16(aData, aOffset + 7);
            aFlags = aData[aOffset + 9];
            aFrameTime = BitConverter.ToInt32(aData, aOffset + 10);
            return Length;
        }
    }

    /// <summary>A compressed change set (ScreenCapture's layout) in low (0) or high (1) quality.</summary>
    internal static class ImgData
    {
        public static byte[] Encode(byte aQuality, byte[] aImage, int aOffset, int aLength)
        {
            BinaryWriter w = PacketType.Writer(PacketType.ImgData);
            w.Write(aQuality);
            w.Write(aLength);
            w.Write(aImage, aOffset, aLength);
            return ((MemoryStream)w.BaseStream).ToArray();
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, out byte aQuality, out byte[] aImage, out int aLength)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.ImgData, 6);
            aQuality = aData[aOffset + 1];
            aLength = BitConverter.ToInt32(aData, aOffset + 2);
            PacketType.Check(aData, aOffset, aCount, PacketType.ImgData, 6 + aLength);
            aImage = new byte[aLength];
            Buffer.BlockCopy(aData, aOffset + 6, aImage, 0, aLength);
            return 6 + aLength;
        }
    }

    /// <summary>The sender's cursor in screen coordinates.</summary>
    internal static class CursorPosition
    {
        public static byte[] Encode(int aX, int aY)
        {
            BinaryWriter w = PacketType.Writer(PacketType.CursorPosition);
            w.Write(aX);
            w.Write(aY);
            return ((MemoryStream)w.BaseStream).ToArray();
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, out int aX, out int aY)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.CursorPosition, 9);
            aX = BitConverter.ToInt32(aData, aOffset + 1);
            aY = BitConverter.ToInt32(aData, aOffset + 5);
            return 9;
        }
    }

    /// <summary>Closes an update set; aFullUpdate tells that it covers the whole screen.</summary>
    internal static class EndUpdate
    {
        public static byte[] Encode(bool aFullUpdate)
        {
            return new byte[] { PacketType.EndUpdate, (byte)(aFullUpdate ? 1 : 0) };
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, ref bool aFullUpdate)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.EndUpdate, 2);
            aFullUpdate = aData[aOffset + 1] != 0;
            return 2;
        }
    }

    /// <summary>A receiver's call to the sender: where to send (aIp) and the receiver's screen size.</summary>
    internal static class ConnectNotice
    {
        public static byte[] Encode(ConnectNoticeType aType, string aIp, short aWidth, short aHeight)
        {
            byte[] ip = Encoding.ASCII.GetBytes(aIp ?? "");
            BinaryWriter w = PacketType.Writer(PacketType.ConnectNotice);
            w.Write((byte)aType);
            w.Write(aWidth);
            w.Write(aHeight);
            w.Write((byte)ip.Length);
            w.Write(ip);
            return ((MemoryStream)w.BaseStream).ToArray();
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, out ConnectNoticeType aType, out string aIp, out short aWidth, out short aHeight)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.ConnectNotice, 7);
            aType = (ConnectNoticeType)aData[aOffset + 1];
            aWidth = BitConverter.ToInt16(aData, aOffset + 2);
            aHeight = BitConverter.ToInt16(aData, aOffset + 4);
            int ipLength = aData[aOffset + 6];
            PacketType.Check(aData, aOffset, aCount, PacketType.ConnectNotice, 7 + ipLength);
            aIp = Encoding.ASCII.GetString(aData, aOffset + 7, ipLength);
            return 7 + ipLength;
        }
    }

    /// <summary>Remote control input: a count, then each INPUT as its type and six 32-bit fields.</summary>
    internal static class Inputs
    {
        private const int InputLength = 28;

        public static byte[] Encode(INPUT[] aInputs, int aStart, int aCount)
        {
            BinaryWriter w = PacketType.Writer(PacketType.Inputs);
            w.Write((short)aCount);
            for (int i = aStart; i < aStart + aCount; i++)
            {
                w.Write(aInputs[i].type);
                w.Write(aInputs[i].mi.dx);
                w.Write(aInputs[i].mi.dy);
                w.Write(aInputs[i].mi.mouseData);
                w.Write(aInputs[i].mi.dwFlags);
                w.Write(aInputs[i].mi.time);
                w.Write(aInputs[i].mi.dwExtraInfo);
            }
            return ((MemoryStream)w.BaseStream).ToArray();
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, out INPUT[] aInputs)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.Inputs, 3);
            int count = BitConverter.ToInt16(aData, aOffset + 1);
            int length = 3 + count * InputLength;
            PacketType.Check(aData, aOffset, aCount, PacketType.Inputs, length);
            aInputs = new INPUT[count];
            for (int i = 0; i < count; i++)
            {
                int p = aOffset + 3 + i * InputLength;
                aInputs[i].type = BitConverter.ToInt32(aData, p);
                aInputs[i].mi.dx = BitConverter.ToInt32(aData, p + 4);
                aInputs[i].mi.dy = BitConverter.ToInt32(aData, p + 8);
                aInputs[i].mi.mouseData = BitConverter.ToInt32(aData, p + 12);
                aInputs[i].mi.dwFlags = BitConverter.ToInt32(aData, p + 16);
                aInputs[i].mi.time = BitConverter.ToInt32(aData, p + 20);
                aInputs[i].mi.dwExtraInfo = BitConverter.ToInt32(aData, p + 24);
            }
            return length;
        }
    }

    /// <summary>A command of the receiver's view, such as the loss of its focus.</summary>
    internal static class GeneralCmd
    {
        public static byte[] Encode(GeneralCommand aCommand)
        {
            return new byte[] { PacketType.GeneralCmd, (byte)aCommand };
        }

        public static int Decode(byte[] aData, int aOffset, int aCount, out GeneralCommand aCommand)
        {
            PacketType.Check(aData, aOffset, aCount, PacketType.GeneralCmd, 2);
            aCommand = (GeneralCommand)aData[aOffset + 1];
            return 2;
        }
    }
}
