using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using Input;
using ScreenTransfer.Packets;
using Xunit;

namespace ScreenTransfer.Tests
{
    [Collection("Screen")]
    public class ChangeSetTests
    {
        private static Color Pixel(RawBitmap aBitmap, int aX, int aY)
        {
            using (Bitmap bitmap = aBitmap.ToBitmap())
            {
                return bitmap.GetPixel(aX, aY);
            }
        }

        private static int Draw(byte[] aChangeSet, RawBitmap aScreen)
        {
            RawBitmap image;
            int drawBlockSize, compressedBlockSize, blocksPerRow;
            int[] changes;
            ScreenUpdate.DecompressChangeSet(aChangeSet, 0, aChangeSet.Length, out image, out drawBlockSize, out compressedBlockSize, out changes, out blocksPerRow);
            Assert.Equal(32, drawBlockSize);
            Assert.Equal(4, blocksPerRow);
            ScreenUpdate.DrawChanges(image, aScreen, changes, compressedBlockSize, drawBlockSize);
            return changes.Sum();
        }

        [Fact]
        public void DecompressingUndoesScreenCaptureAndDrawsTheChangedBlocks()
        {
            using (TestSender sender = new TestSender(true))
            {
                RawBitmap screen = new RawBitmap(100, 70, PixelFormat.Format32bppRgb);
                sender.Paint(Color.Red, Color.Blue);
                bool full;
                // 100x70 in 32 px blocks: 4 x 3 blocks, the last column and row cut off.
                Assert.Equal(12, Draw(sender.Frame(false, out full), screen));
                Assert.True(full);
                TestSender.AssertNear(Color.Red, Pixel(screen, 20, 35));
                TestSender.AssertNear(Color.Blue, Pixel(screen, 80, 35));
                TestSender.AssertNear(Color.Blue, Pixel(screen, 97, 66));

                sender.Paint(Color.Lime, Color.Blue);
                Assert.Equal(6, Draw(sender.Frame(false, out full), screen));
                Assert.False(full);
                TestSender.AssertNear(Color.Lime, Pixel(screen, 20, 35));
                TestSender.AssertNear(Color.Blue, Pixel(screen, 80, 35));
            }
        }
    }

    public class CodecTests
    {
        private static Bitmap Filled(int aWidth, int aHeight, Color aColor)
        {
            Bitmap bitmap = new Bitmap(aWidth, aHeight, PixelFormat.Format32bppRgb);
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                g.Clear(aColor);
            }
            return bitmap;
        }

        [Fact]
        public void DrawChangesScalesHalfSizeBlocksIntoPlace()
        {
            // Video mode sends 16 px blocks for 32 px ones: changes 1 and 3 of a 2 x 2 map.
            Bitmap strip = new Bitmap(32, 16, PixelFormat.Format32bppRgb);
            using (Graphics g = Graphics.FromImage(strip))
            {
                g.Clear(Color.Red);
                g.FillRectangle(Brushes.Blue, 16, 0, 16, 16);
            }
            RawBitmap screen = new RawBitmap(64, 64, PixelFormat.Format32bppRgb);
            ScreenUpdate.DrawChanges(new RawBitmap(strip), screen, new[] { 0, 1, 0, 1, 0, 0, 0, 0 }, 16, 32);

            Bitmap result = screen.ToBitmap();
            Assert.Equal(Color.Red.ToArgb(), result.GetPixel(63, 31).ToArgb());
            Assert.Equal(Color.Blue.ToArgb(), result.GetPixel(32, 63).ToArgb());
        }

        [Fact]
        public void EqualSizeCopyStopsAtTheSourcesRightEdge()
        {
            // A cursor background at the screen's right edge: 10 of its 32 columns lie on the screen.
            RawBitmap screen = new RawBitmap(Filled(40, 40, Color.Red));
            RawBitmap background = new RawBitmap(Filled(32, 32, Color.Lime));
            BitmapTools.CopyAndResizeBitmap(screen, new Rectangle(30, 0, 32, 32), background, new Rectangle(0, 0, 32, 32));

            Bitmap result = background.ToBitmap();
            Assert.Equal(Color.Red.ToArgb(), result.GetPixel(9, 0).ToArgb());
            Assert.Equal(Color.Lime.ToArgb(), result.GetPixel(10, 0).ToArgb());
        }

        [Fact]
        public void BilinearHalvingKeepsEachPixelInPlace()
        {
            Bitmap source = Filled(4, 2, Color.Blue);
            using (Graphics g = Graphics.FromImage(source))
            {
                g.FillRectangle(Brushes.Red, 0, 0, 1, 2);
            }
            RawBitmap half = new RawBitmap(2, 1, PixelFormat.Format32bppRgb);
            BitmapTools.ResizeBitmapBilinear(source, half);
            Assert.Equal(Color.Red.ToArgb(), half.ToBitmap().GetPixel(0, 0).ToArgb());
        }

        [Fact]
        public void ErasureCodeRebuildsEachPartFromAnyDataCountPackets()
        {
            RSEncoding rs = new RSEncoding(Common.MaxPacketsPerEncoding);
            byte[] data = new byte[300000];
            new Random(3).NextBytes(data);
            List<RSEncoding.Packet> packets = rs.Encode(7, data, 0, data.Length, 10).Select(p =>
            {
                RSEncoding.Packet packet = null;
                Assert.Equal(p.Length, rs.ReadPacket(p, 0, p.Length, ref packet));
                return packet;
            }).ToList();
            // Three parts: 100 + 100 + 17 data packets, 10 + 10 + 2 parity packets.
            Assert.Equal(new[] { 110, 110, 19 }, packets.GroupBy(p => p.PartNum).Select(g => g.Count()));

            // Lose ten data packets of part 0 and two of part 2, as many as they have parity packets.
            List<RSEncoding.Packet> received = packets.Where(p =>
                !(p.PartNum == 0 && p.Parity == 0 && p.Index % 10 == 4) && !(p.PartNum == 2 && (p.Index == 5 || p.Index == 9))).ToList();
            received.Add(received[50]);
            Assert.Equal(data, rs.UnsafeDecode(received));

            received.RemoveAll(p => p.PartNum == 2 && p.Parity == 1);
            Assert.Null(rs.UnsafeDecode(received));

            // With as many parity packets as data packets, the parity alone will do.
            List<RSEncoding.Packet> parity = new List<RSEncoding.Packet>();
            foreach (byte[] p in rs.Encode(8, data, 100, 3000, 100).Skip(3))
            {
                RSEncoding.Packet packet = null;
                rs.ReadPacket(p, 0, p.Length, ref packet);
                parity.Add(packet);
            }
            Assert.Equal(data.Skip(100).Take(3000), rs.UnsafeDecode(parity));

            RSEncoding.Packet bad = null;
            byte[] first = rs.Encode(0, data, 0, 1000, 0)[0];
            Assert.Equal(-1, rs.ReadPacket(first, 0, first.Length - 1, ref bad));
            Assert.Equal(-1, rs.ReadPacket(first, 0, RSEncoding.HeaderLen, ref bad));
        }

        [Fact]
        public void DataBlocksAreFoundInAStreamWithDamagedBytes()
        {
            byte[] one = new byte[] { PacketType.GeneralCmd, 1 };
            DataBlock block = new DataBlock(4);
            block.AddData(one);
            block.AddData(one);
            byte[] encoded = block.Encode();
            byte[] stream = new byte[] { 9, 9, 9 }.Concat(encoded).Concat(encoded.Take(5)).ToArray();
            int count = stream.Length;

            Assert.Equal(-1, DataBlock.PeekLength(stream, 0, count));
            Assert.True(DataBlock.FindNext(ref stream, ref count, 1));
            Assert.False(DataBlock.FindNext(ref stream, ref count, 0));
            Assert.Equal(4, DataBlock.PeekLength(stream, 0, count));

            int sequence = 0, length = 0;
            byte[] data = null;
            Assert.Equal(encoded.Length, DataBlock.Decode(stream, 0, count, ref sequence, ref data, ref length));
            Assert.Equal(4, sequence);
            Assert.Equal(one.Concat(one), data);

            // The second block is cut short.
            Assert.Throws<InvalidDataException>(() => DataBlock.Decode(stream, encoded.Length, count - encoded.Length, ref sequence, ref data, ref length));
            byte[] noBlock = new byte[] { 1, 2, 3, 4, 5, 6, 7 };
            int noCount = noBlock.Length;
            Assert.True(DataBlock.FindNext(ref noBlock, ref noCount, 1));
            Assert.Equal(3, noCount);
        }

        [Fact]
        public void ControlPacketsReadBackInOrderAndShortOnesAreRejected()
        {
            INPUT key = new INPUT { type = Constants.INPUT_KEYBOARD };
            key.ki.wVk = 65;
            key.ki.dwFlags = Constants.KEYEVENTF_KEYUP;
            byte[] notice = ConnectNotice.Encode(ConnectNoticeType.HelloMulticast, "239.1.2.3", 1280, 1024);
            byte[] inputs = Inputs.Encode(new[] { new INPUT(), key }, 1, 1);
            byte[] data = notice.Concat(inputs).Concat(GeneralCmd.Encode(GeneralCommand.LostFocus)).ToArray();

            ConnectNoticeType type;
            string ip;
            short width, height;
            int pos = ConnectNotice.Decode(data, 0, data.Length, out type, out ip, out width, out height);
            Assert.Equal(ConnectNoticeType.HelloMulticast, type);
            Assert.Equal("239.1.2.3", ip);
            Assert.Equal(1280, width);
            Assert.Equal(1024, height);

            INPUT[] read;
            pos += Inputs.Decode(data, pos, data.Length - pos, out read);
            Assert.Single(read);
            Assert.Equal(65, read[0].ki.wVk);
            Assert.Equal(Constants.KEYEVENTF_KEYUP, read[0].ki.dwFlags);

            GeneralCommand command;
            pos += GeneralCmd.Decode(data, pos, data.Length - pos, out command);
            Assert.Equal(GeneralCommand.LostFocus, command);
            Assert.Equal(data.Length, pos);

            Assert.Throws<InvalidDataException>(() => Inputs.Decode(inputs, 0, inputs.Length - 1, out read));
            Assert.Throws<InvalidDataException>(() => GeneralCmd.Decode(inputs, 0, inputs.Length, out command));
        }
    }
}
