using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace ScreenTransfer
{
    /// <summary>
    /// The receiver's side of ScreenCapture.CompressScreenBitmaps: unpacks a change set into the
    /// strip of changed blocks and the change map, and draws the blocks onto the screen bitmap.
    /// </summary>
    internal static class ScreenUpdate
    {
        /// <summary>
        /// Reads a change set: total length (4), block size on screen (2), block size in the strip
        /// (2), JPEG count (2), the change map (map length 2, blocks per row 2, one bit per block,
        /// least significant first), then each JPEG after its length (4). The JPEGs, side by side,
        /// form aImage, one block high. aReserved receives the map's blocks per row.
        /// </summary>
        public static void DecompressChangeSet(byte[] aData, int aOffset, int aLength, out RawBitmap aImage, out int aDrawBlockSize, out int aCompressedBlockSize, out int[] aChanges, out int aReserved)
        {
            if (aLength < 14 || BitConverter.ToInt32(aData, aOffset) > aLength)
            {
                throw new InvalidDataException("Change set too short");
            }
            aDrawBlockSize = BitConverter.ToInt16(aData, aOffset + 4);
            aCompressedBlockSize = BitConverter.ToInt16(aData, aOffset + 6);
            int subSetCount = BitConverter.ToInt16(aData, aOffset + 8);
            int pos = aOffset + 10;
            int mapLength = BitConverter.ToInt16(aData, pos);
            aReserved = BitConverter.ToInt16(aData, pos + 2);
            pos += 4;

            aChanges = new int[mapLength * 8];
            int changedCount = 0;
            for (int i = 0; i < aChanges.Length; i++)
            {
                aChanges[i] = (aData[pos + i / 8] >> (i % 8)) & 1;
                changedCount += aChanges[i];
            }
            pos += mapLength;

            aImage = new RawBitmap(Math.Max(1, changedCount * aCompressedBlockSize), Math.Max(1, aCompressedBlockSize), PixelFormat.Format32bppRgb);
            int x = 0;
            for (int i = 0; i < subSetCount; i++)
            {
                int jpegLength = BitConverter.ToInt32(aData, pos);
                using (MemoryStream stream = new MemoryStream(aData, pos + 4, jpegLength))
                using (Bitmap jpeg = new Bitmap(stream))
                {
                    BitmapTools.CopyAndResizeBitmap(jpeg, aImage, new Rectangle(x, 0, jpeg.Width, jpeg.Height));
                    x += jpeg.Width;
                }
                pos += 4 + jpegLength;
            }
        }

        /// <summary>
        /// Draws the n-th block of aImage at the n-th changed block of the map, scaled from
        /// aCompressedBlockSize to aDrawBlockSize. The map has one row per aDrawBlockSize pixels of
        /// screen height, one column per aDrawBlockSize pixels of width, edge blocks cut off.
        /// </summary>
        public static void DrawChanges(RawBitmap aImage, RawBitmap aScreen, int[] aChanges, int aCompressedBlockSize, int aDrawBlockSize)
        {
            int blocksPerRow = (aScreen.Width + aDrawBlockSize - 1) / aDrawBlockSize;
            int n = 0;
            for (int i = 0; i < aChanges.Length; i++)
            {
                if (aChanges[i] != 1)
                {
                    continue;
                }
                BitmapTools.CopyAndResizeBitmap(
                    aImage, new Rectangle(n * aCompressedBlockSize, 0, aCompressedBlockSize, aCompressedBlockSize),
                    aScreen, new Rectangle((i % blocksPerRow) * aDrawBlockSize, (i / blocksPerRow) * aDrawBlockSize, aDrawBlockSize, aDrawBlockSize));
                n++;
            }
        }
    }

    /// <summary>The packets of one master sequence, decompressed: what the draw thread puts on the screen.</summary>
    internal class DecompressedUpdateSet : IDisposable
    {
        public int Id;
        public Rectangle ScreenBounds;
        public int frameTime;

        public RawBitmap lowQImage;
        public int[] lowQChanges;
        public int lowQCompressedBlockSize;
        public int lowQDrawBlockSize;

        public RawBitmap highQImage;
        public int[] highQChanges;
        public int highQCompressedBlockSize;
        public int highQDrawBlockSize;

        public Point CursorLocation;
        public bool CursorLocationSet;

        public DecompressedUpdateSet(int aId)
        {
            Id = aId;
        }

        public void Dispose()
        {
            if (lowQImage != null)
            {
                lowQImage.Dispose();
            }
            if (highQImage != null)
            {
                highQImage.Dispose();
            }
            lowQImage = null;
            highQImage = null;
        }
    }

    /// <summary>
    /// The screen pixels under the drawn cursor: Image holds them, ImageRect is their place in
    /// Image and Rect their place on the screen; Updated while they are to be put back.
    /// </summary>
    internal class CursorImage
    {
        public RawBitmap Image;
        public Rectangle ImageRect;
        public Rectangle Rect;
        public bool Updated;

        public CursorImage(RawBitmap aImage, Rectangle aImageRect)
        {
            Image = aImage;
            ImageRect = aImageRect;
            Rect = aImageRect;
        }
    }

    /// <summary>What a connect notice tells the sender at SenderIp: its Type and where to send (Ip).</summary>
    internal class ConnectNoticeInfo
    {
        public Packets.ConnectNoticeType Type;
        public string SenderIp;
        public string Ip;
    }
}
