using System;
using System.Collections.Generic;

namespace ScreenTransfer
{
    /// <summary>
    /// Reed-Solomon erasure code over UDP packets. The data of one master sequence is cut into
    /// parts of at most MaxPackets data packets; each part gets parity packets, and any DataCount
    /// packets of a part, data or parity, rebuild it. Arithmetic is in GF(256); parity row r has the
    /// Cauchy coefficients 1/(r xor i), so every DataCount rows of the code can be inverted.
    /// </summary>
    internal class RSEncoding
    {
        /// <summary>
        /// Master sequence (4), part number (2), part count (2), data packets of the part (1), row
        /// of this packet (1: data rows first, then parity), bytes of the part (4).
        /// </summary>
        public const int HeaderLen = 14;

        /// <summary>One received packet; Parity is 0 for a data packet, else the number of the parity packet.</summary>
        public class Packet
        {
            public int MasterSequence;
            public int PartNum;
            public int PartsTotal;
            public int DataCount;
            public int Index;
            public int PartLength;
            public byte[] Data;

            public int Parity
            {
                get { return Index < DataCount ? 0 : Index - DataCount + 1; }
            }
        }

        private static readonly byte[] sExp = new byte[512];
        private static readonly int[] sLog = new int[256];

        static RSEncoding()
        {
            int x = 1;
            for (int i = 0; i < 255; i++)
            {
                sExp[i] = (byte)x;
                sLog[x] = i;
                x <<= 1;
                if (x > 255)
                {
                    x ^= 0x11D;
                }
            }
            for (int i = 255; i < 512; i++)
            {
                sExp[i] = sExp[i - 255];
            }
        }

        private readonly int mMaxPackets;

        public RSEncoding(int aMaxPackets)
        {
            mMaxPackets = aMaxPackets;
        }

        private static byte Mul(int a, int b)
        {
            return a == 0 || b == 0 ? (byte)0 : sExp[sLog[a] + sLog[b]];
        }

        private static byte Inv(int a)
        {
            return sExp[255 - sLog[a]];
        }

        /// <summary>Coefficient of data packet aColumn in row aRow of a part with aDataCount data packets.</summary>
        private static byte Coefficient(int aRow, int aColumn, int aDataCount)
        {
            if (aRow < aDataCount)
            {
                return (byte)(aRow == aColumn ? 1 : 0);
            }
            return Inv(aRow ^ aColumn);
        }

        /// <summary>aTarget += aFactor * aSource, byte by byte.</summary>
        private static void AddMultiple(byte[] aTarget, int aTargetOffset, byte[] aSource, int aSourceOffset, int aCount, byte aFactor)
        {
            if (aFactor == 0)
            {
                return;
            }
            int log = sLog[aFactor];
            for (int i = 0; i < aCount; i++)
            {
                byte b = aSource[aSourceOffset + i];
                if (b != 0)
                {
                    aTarget[aTargetOffset + i] ^= sExp[log + sLog[b]];
                }
            }
        }

        /// <summary>
        /// Cuts aCount bytes into packets of master sequence aMasterSequence, with aParityPercent
        /// parity packets (rounded up) for each part.
        /// </summary>
        public List<byte[]> Encode(int aMasterSequence, byte[] aData, int aOffset, int aCount, int aParityPercent)
        {
            int symbolMax = Common.PacketSize - HeaderLen;
            int partMax = mMaxPackets * symbolMax;
            int parts = Math.Max(1, (aCount + partMax - 1) / partMax);
            List<byte[]> packets = new List<byte[]>();
            for (int part = 0; part < parts; part++)
            {
                int partOffset = aOffset + part * partMax;
                int partLength = Math.Min(partMax, aCount - part * partMax);
                int dataCount = Math.Max(1, (partLength + symbolMax - 1) / symbolMax);
                int symbol = Math.Max(1, (partLength + dataCount - 1) / dataCount);
                int parityCount = Math.Min((dataCount * aParityPercent + 99) / 100, 255 - dataCount);
                byte[][] rows = new byte[dataCount + parityCount][];
                for (int row = 0; row < rows.Length; row++)
                {
                    rows[row] = new byte[HeaderLen + symbol];
                    byte[] p = rows[row];
                    Buffer.BlockCopy(BitConverter.GetBytes(aMasterSequence), 0, p, 0, 4);
                    Buffer.BlockCopy(BitConverter.GetBytes((short)part), 0, p, 4, 2);
                    Buffer.BlockCopy(BitConverter.GetBytes((short)parts), 0, p, 6, 2);
                    p[8] = (byte)dataCount;
                    p[9] = (byte)row;
                    Buffer.BlockCopy(BitConverter.GetBytes(partLength), 0, p, 10, 4);
                    if (row < dataCount)
                    {
                        int start = row * symbol;
                        Buffer.BlockCopy(aData, partOffset + start, p, HeaderLen, Math.Max(0, Math.Min(symbol, partLength - start)));
                    }
                    else
                    {
                        for (int column = 0; column < dataCount; column++)
                        {
                            AddMultiple(p, HeaderLen, rows[column], HeaderLen, symbol, Coefficient(row, column, dataCount));
                        }
                    }
                }
                packets.AddRange(rows);
            }
            return packets;
        }

        /// <summary>Reads a packet's header and data; returns the bytes it takes, or -1 where no packet stands.</summary>
        public int ReadPacket(byte[] aBuffer, int aOffset, int aCount, ref Packet aPacket)
        {
            if (aCount <= HeaderLen)
            {
                return -1;
            }
            Packet p = aPacket ?? new Packet();
            p.MasterSequence = BitConverter.ToInt32(aBuffer, aOffset);
            p.PartNum = BitConverter.ToInt16(aBuffer, aOffset + 4);
            p.PartsTotal = BitConverter.ToInt16(aBuffer, aOffset + 6);
            p.DataCount = aBuffer[aOffset + 8];
            p.Index = aBuffer[aOffset + 9];
            p.PartLength = BitConverter.ToInt32(aBuffer, aOffset + 10);
            int symbol = aCount - HeaderLen;
            if (p.PartNum < 0 || p.PartNum >= p.PartsTotal || p.DataCount == 0 || p.Index == 255
                || p.PartLength < 0 || (p.PartLength + p.DataCount - 1) / p.DataCount != symbol && p.PartLength > 0)
            {
                return -1;
            }
            p.Data = new byte[symbol];
            Buffer.BlockCopy(aBuffer, aOffset + HeaderLen, p.Data, 0, symbol);
            aPacket = p;
            return HeaderLen + symbol;
        }

        /// <summary>
        /// Rebuilds the data of one master sequence from its packets (duplicates allowed); null
        /// when a part has fewer than DataCount different packets. The headers are trusted as read.
        /// </summary>
        public byte[] UnsafeDecode(List<Packet> aPackets)
        {
            if (aPackets == null || aPackets.Count == 0)
            {
                return null;
            }
            int partsTotal = aPackets[0].PartsTotal;
            Packet[][] rows = new Packet[partsTotal][];
            int total = 0;
            foreach (Packet p in aPackets)
            {
                if (p.PartNum >= partsTotal)
                {
                    return null;
                }
                if (rows[p.PartNum] == null)
                {
                    rows[p.PartNum] = new Packet[255];
                    total += p.PartLength;
                }
                rows[p.PartNum][p.Index] = p;
            }

            byte[] data = new byte[total];
            int offset = 0;
            foreach (Packet[] part in rows)
            {
                if (part == null || !DecodePart(part, data, offset))
                {
                    return null;
                }
                offset += Array.Find(part, p => p != null).PartLength;
            }
            return data;
        }

        /// <summary>Writes the part held by aRows (indexed by row) to aData at aOffset.</summary>
        private static bool DecodePart(Packet[] aRows, byte[] aData, int aOffset)
        {
            Packet first = Array.Find(aRows, p => p != null);
            int k = first.DataCount;
            int length = first.PartLength;
            int symbol = first.Data.Length;

            // The rows used: every data row present, then parity rows for the missing ones.
            int[] used = new int[k];
            int count = 0;
            for (int row = 0; row < aRows.Length && count < k; row++)
            {
                if (aRows[row] != null)
                {
                    used[count++] = row;
                }
            }
            if (count < k)
            {
                return false;
            }

            // Inverse of the k x k matrix of the used rows, by Gauss-Jordan elimination.
            byte[,] m = new byte[k, k];
            byte[,] inv = new byte[k, k];
            for (int i = 0; i < k; i++)
            {
                inv[i, i] = 1;
                for (int j = 0; j < k; j++)
                {
                    m[i, j] = Coefficient(used[i], j, k);
                }
            }
            for (int c = 0; c < k; c++)
            {
                int pivot = c;
                while (m[pivot, c] == 0)
                {
                    pivot++;
                }
                for (int j = 0; j < k; j++)
                {
                    byte t = m[c, j]; m[c, j] = m[pivot, j]; m[pivot, j] = t;
                    t = inv[c, j]; inv[c, j] = inv[pivot, j]; inv[pivot, j] = t;
                }
                byte scale = Inv(m[c, c]);
                for (int j = 0; j < k; j++)
                {
                    m[c, j] = Mul(m[c, j], scale);
                    inv[c, j] = Mul(inv[c, j], scale);
                }
                for (int i = 0; i < k; i++)
                {
                    byte f = m[i, c];
                    if (i != c && f != 0)
                    {
                        for (int j = 0; j < k; j++)
                        {
                            m[i, j] ^= Mul(f, m[c, j]);
                            inv[i, j] ^= Mul(f, inv[c, j]);
                        }
                    }
                }
            }

            byte[] symbolData = new byte[symbol];
            for (int i = 0; i < k; i++)
            {
                byte[] source;
                if (aRows[i] != null)
                {
                    source = aRows[i].Data;
                }
                else
                {
                    Array.Clear(symbolData, 0, symbol);
                    for (int j = 0; j < k; j++)
                    {
                        AddMultiple(symbolData, 0, aRows[used[j]].Data, 0, symbol, inv[i, j]);
                    }
                    source = symbolData;
                }
                int n = Math.Min(symbol, length - i * symbol);
                if (n > 0)
                {
                    Buffer.BlockCopy(source, 0, aData, aOffset + i * symbol, n);
                }
            }
            return true;
        }
    }
}
