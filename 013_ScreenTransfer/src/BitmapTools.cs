/*
 * Copies, rescales, blends and compares 32-bit and 24-bit pixel buffers through raw pointers.
 * Overloads that take a GDI+ Bitmap lock its bits, wrap the locked memory in a RawBitmap without
 * copying it, delegate to the RawBitmap version, and then unlock. The scaling routines use
 * nearest-neighbour sampling through precomputed index or step tables, with one bilinear and one
 * 2x2-averaging variant. The HasChanged family compares a rectangle of two same-layout buffers and
 * stops at the first difference. Callers must supply buffers large enough for the sizes and
 * strides given, because none of the pointer loops check bounds.
 */
namespace ScreenTransfer
{
    using System;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;

    internal class BitmapTools
    {
        /// <summary>
        /// Uses the whole source bitmap as the source rectangle.
        /// </summary>
        public static void CopyAndResizeBitmap(Bitmap source, RawBitmap dest, Rectangle destRect)
        {
            BitmapTools.CopyAndResizeBitmap(source, new Rectangle(0, 0, source.Width, source.Height), dest, destRect);
        }

        /// <summary>
        /// The RawBitmap wrapper only points at the locked memory, so it is valid only until
        /// UnlockBits runs after the copy.
        /// </summary>
        public static void CopyAndResizeBitmap(Bitmap srcBitmap, Rectangle srcRect, RawBitmap dstBitmap, Rectangle rect)
        {
            BitmapData srcData = srcBitmap.LockBits(new Rectangle(0, 0, srcBitmap.Width, srcBitmap.Height),
                ImageLockMode.ReadOnly, srcBitmap.PixelFormat);
            RawBitmap srcRawBitmap = new RawBitmap(srcData.Width, srcData.Height, srcData.Stride, srcData.PixelFormat,
                srcData.Scan0);

            CopyAndResizeBitmap(srcRawBitmap, srcRect, dstBitmap, rect);

            srcBitmap.UnlockBits(srcData);
        }

        public static void CopyAndResizeBitmap(RawBitmap source, RawBitmap dest, Rectangle destRect)
        {
            BitmapTools.CopyAndResizeBitmap(source, new Rectangle(0, 0, source.Width, source.Height), dest, destRect);
        }

        public static unsafe void CopyAndResizeBitmap(RawBitmap source, Rectangle sourceRect, RawBitmap dest,
            Rectangle destRect)
        {
            // The scale factors come from the requested rectangles before clipping, so clipping
            // one side never changes the sampling ratio.
            double scaleX = (double) sourceRect.Width / destRect.Width;
            double scaleY = (double) sourceRect.Height / destRect.Height;

            FixRectLimits(source, ref sourceRect);
            FixRectLimits(dest, ref destRect);

            // Limits the copy to what fits in both clipped rectangles at the fixed scale. For
            // example, a 200-wide source into a 100-wide destination gives scaleX 2; if the source
            // is clipped to 150, width becomes min(100, 75) = 75.
            int width = Math.Min(destRect.Width, (int) (sourceRect.Width / scaleX));
            int height = Math.Min(destRect.Height, (int) (sourceRect.Height / scaleY));

            // GetBytesPerPixel returns 0 for unknown formats, and then no branch below matches, so
            // the call writes nothing.
            int srcPixelSize = GetBytesPerPixel(source.PixelFormat);
            int dstPixelSize = GetBytesPerPixel(dest.PixelFormat);

            // Handle specific cases separately for maximum speed
            if (srcPixelSize == 4 && dstPixelSize == 4)
            {
                // Pointers are typed as int, so each step moves one 4-byte pixel, and Stride/4
                // gives the row length in pixels.
                int* srcBits = (int*) source.Scan0.ToPointer() +
                               (sourceRect.Y*(source.Stride/4) + sourceRect.X);
                int* dstBits = (int*) dest.Scan0.ToPointer() +
                               (destRect.Y*(dest.Stride/4) + destRect.X);

                // Exact comparison, so the fast row-copy path runs only when both rectangles had
                // identical sizes.
                if (scaleY == 1 && scaleX == 1)
                {
                    int dstStrideAdj = dest.Stride/4;
                    int srcStrideAdj = source.Stride/4;
                    // This uses the computed width, so the copy stays within both clipped
                    // rectangles.
                    int numBytes = width*4;

                    for (int y = 0; y < height; y++)
                    {
                        Common.MemCpy((void*) &dstBits[y*dstStrideAdj], (void*) &srcBits[y*srcStrideAdj], numBytes);
                    }
                }
                else
                {
                    int[] mulTable = new int[width];

                    // The table holds the pointer step taken after writing each destination pixel,
                    // as the difference between successive truncated source positions. With scaleX
                    // 2 every entry is 2, so source pixels 0, 2, 4 and so on are read.
                    mulTable[0] = (int) scaleX;
                    for (int x = 1; x < width; x++)
                    {
                        mulTable[x] = (int) (x*scaleX) - (int) ((x - 1)*scaleX);
                    }

                    for (int y = 0; y < height; y++)
                    {
                        int dstYAdj = y*(dest.Stride/4);
                        // The source row is the truncated scaled row, so rows repeat when
                        // enlarging and are skipped when shrinking.
                        int srcYAdj = (int) (y*scaleY)*(source.Stride/4);
                        int* savedDstBits = &dstBits[dstYAdj];
                        int* savedSrcBits = &srcBits[srcYAdj];

                        for (int x = 0; x < width; x++)
                        {
                            *savedDstBits++ = *savedSrcBits;
                            savedSrcBits += mulTable[x];
                        }
                    }
                }
            }
            else if (srcPixelSize == 3 && dstPixelSize == 4)
            {
                // The source is addressed in bytes because 3-byte pixels don't align to int steps.
                byte* srcBits = (byte*) source.Scan0.ToPointer() + (sourceRect.Y*source.Stride + sourceRect.X*3);
                int* dstBits = (int*) dest.Scan0.ToPointer() +
                               (destRect.Y*(dest.Stride/4) + destRect.X);

                if (scaleY == 1 && scaleX == 1)
                {
                    for (int y = 0; y < height; y++)
                    {
                        int dstYAdj = y*dest.Stride/4;
                        int srcYAdj = y*source.Stride;
                        int* savedDstBits = &dstBits[dstYAdj];
                        byte* savedSrcBits = &srcBits[srcYAdj];

                        // Each pixel is read as a 4-byte int starting at a 3-byte pixel, which
                        // touches the first byte of the next pixel. The last pixel of the row is
                        // assembled from its three bytes instead, so that read stays inside the
                        // row.
                        for (int x = 0; x < width - 1; x++)
                        {
                            *savedDstBits++ = *(int*) savedSrcBits;
                            savedSrcBits += 3;
                        }
                        *savedDstBits = *savedSrcBits + (*(savedSrcBits + 1) << 8) + (*(savedSrcBits + 2) << 16);
                    }
                }
                else
                {
                    int[] mulTable = new int[width];

                    // The cast applies to scaleX before multiplying by 3, so steps are whole
                    // pixels converted to bytes.
                    mulTable[0] = (int) scaleX*3;
                    for (int x = 1; x < width; x++)
                    {
                        mulTable[x] = (int) (x*scaleX)*3 - (int) ((x - 1)*scaleX)*3;
                    }

                    for (int y = 0; y < height; y++)
                    {
                        int dstYAdj = y*dest.Stride/4;
                        int srcYAdj = (int) (y*scaleY)*source.Stride;
                        int* savedDstBits = &dstBits[dstYAdj];
                        byte* savedSrcBits = &srcBits[srcYAdj];

                        for (int x = 0; x < width - 1; x++)
                        {
                            *savedDstBits++ = *(int*) savedSrcBits;
                            savedSrcBits += mulTable[x];
                        }
                        *savedDstBits = *savedSrcBits + (*(savedSrcBits + 1) << 8) + (*(savedSrcBits + 2) << 16);
                    }
                }
            }
            else if (srcPixelSize == 3 && dstPixelSize == 3)
            {
                // Both sides are 3-byte pixels, addressed in bytes.
                byte* srcBits = (byte*) source.Scan0.ToPointer() + (sourceRect.Y*source.Stride + sourceRect.X*3);
                byte* dstBits = (byte*) dest.Scan0.ToPointer() + (destRect.Y*dest.Stride + destRect.X*3);

                if (scaleY == 1 && scaleX == 1)
                {
                    for (int y = 0; y < height; y++)
                    {
                        int dstYAdj = y*dest.Stride;
                        int srcYAdj = y*source.Stride;
                        byte* savedDstBits = &dstBits[dstYAdj];
                        byte* savedSrcBits = &srcBits[srcYAdj];

                        // Each 4-byte write spills one byte into the next destination pixel, and
                        // the next write overwrites it. The final pixel is copied byte by byte so
                        // nothing is written past it.
                        for (int x = 0; x < width - 1; x++)
                        {
                            *(int*) savedDstBits = *(int*) savedSrcBits;
                            savedSrcBits += 3;
                            savedDstBits += 3;
                        }
                        *savedDstBits++ = *savedSrcBits++;
                        *savedDstBits++ = *savedSrcBits++;
                        *savedDstBits++ = *savedSrcBits++;
                    }
                }
                else
                {
                    int[] mulTable = new int[width];

                    mulTable[0] = (int) scaleX*3;
                    for (int x = 1; x < width; x++)
                    {
                        mulTable[x] = (int) (x*scaleX)*3 - (int) ((x - 1)*scaleX)*3;
                    }

                    for (int y = 0; y < height; y++)
                    {
                        int dstYAdj = y*dest.Stride;
                        int srcYAdj = (int) (y*scaleY)*source.Stride;
                        byte* savedDstBits = &dstBits[dstYAdj];
                        byte* savedSrcBits = &srcBits[srcYAdj];

                        for (int x = 0; x < width - 1; x++)
                        {
                            *(int*) savedDstBits = *(int*) savedSrcBits;
                            savedSrcBits += mulTable[x];
                            savedDstBits += 3;
                        }
                        *savedDstBits++ = *savedSrcBits++;
                        *savedDstBits++ = *savedSrcBits++;
                        *savedDstBits++ = *savedSrcBits++;
                    }
                }
            }
        }

        /// <summary>
        /// Copies Stride*Height bytes in one block, so the destination must hold at least that many
        /// bytes and use the same stride for the rows to line up.
        /// </summary>
        public static unsafe void CopyBitmap(RawBitmap source, RawBitmap destination)
        {
            Common.MemCpy(destination.Scan0.ToPointer(), source.Scan0.ToPointer(), source.Stride*source.Height);
        }

        /// <summary>
        /// Same block copy, but from locked GDI+ memory, which includes any row padding the
        /// bitmap's stride has.
        /// </summary>
        public static unsafe void CopyBitmap(Bitmap source, RawBitmap destination)
        {
            BitmapData bmpData = source.LockBits(new Rectangle(0, 0, source.Width, source.Height),
                ImageLockMode.ReadOnly, source.PixelFormat);
            Common.MemCpy(destination.Scan0.ToPointer(), bmpData.Scan0.ToPointer(), bmpData.Stride*bmpData.Height);
            source.UnlockBits(bmpData);
        }

        /// <summary>
        /// Caps a's size at b's size and leaves its position alone.
        /// </summary>
        public static void FixRectLimits(ref Rectangle a, Rectangle b)
        {
            a.Width = Math.Min(a.Width, b.Width);
            a.Height = Math.Min(a.Height, b.Height);
        }

        /// <summary>
        /// Trims only the right and bottom edges. For example, X 90 and Width 20 in a 100-wide
        /// bitmap becomes Width 10. X and Y themselves are not checked.
        /// </summary>
        public static void FixRectLimits(RawBitmap bmp, ref Rectangle rect)
        {
            if (rect.X + rect.Width > bmp.Width)
            {
                rect.Width = bmp.Width - rect.X;
            }
            if (rect.Y + rect.Height > bmp.Height)
            {
                rect.Height = bmp.Height - rect.Y;
            }
        }

        /// <summary>
        /// Maps the four supported formats to 3 or 4 bytes and returns 0 for every other format.
        /// </summary>
        public static int GetBytesPerPixel(PixelFormat format)
        {
            PixelFormat pixelFormat = format;

            switch (pixelFormat)
            {
                case PixelFormat.Format24bppRgb:
                    return 3;

                case PixelFormat.Format32bppArgb:
                    return 4;

                case PixelFormat.Format32bppPArgb:
                    return 4;

                case PixelFormat.Format32bppRgb:
                    return 4;
            }
            return 0;
        }

        /// <summary>
        /// Alpha-blends a source rectangle onto a destination rectangle and returns the
        /// destination. Only 4-byte pixels on both sides are handled. Any other combination throws
        /// NotSupportedException.
        /// </summary>
        public static unsafe RawBitmap DrawBitmap(RawBitmap srcBitmap, Rectangle srcRect, RawBitmap dstBitmap,
            Rectangle dstRect)
        {
            FixRectLimits(srcBitmap, ref srcRect);
            FixRectLimits(dstBitmap, ref dstRect);
            // After the source is clipped to its bitmap and the destination to its own, the source
            // size is also capped at the destination size, so the loops fit both.
            FixRectLimits(ref srcRect, dstRect);


            int srcPixelSize = GetBytesPerPixel(srcBitmap.PixelFormat);
            int dstPixelSize = GetBytesPerPixel(dstBitmap.PixelFormat);

            if (srcPixelSize == 4 && dstPixelSize == 4)
            {
                IntPtr destScan0 = dstBitmap.Scan0;
                IntPtr originalScan0 = srcBitmap.Scan0;
                int bytesPerPixel = BitmapTools.GetBytesPerPixel(srcBitmap.PixelFormat);
                void* dstPointer = destScan0.ToPointer();
                void* srcPointer = originalScan0.ToPointer();
                byte* dstBits = (byte*) (((byte*) dstPointer) +
                                        ((dstRect.Y*dstBitmap.Stride) + (dstRect.X*bytesPerPixel)));
                byte* srcBits = (byte*) (((byte*) srcPointer) +
                                         ((srcRect.Y*srcBitmap.Stride) + (srcRect.X*bytesPerPixel)));
                for (int i = 0; i < srcRect.Height; i++)
                {
                    byte* srcPixel = (byte*) (srcBits + (i*srcBitmap.Stride));
                    byte* dstPixel = (byte*) (dstBits + (i*dstBitmap.Stride));
                    for (int j = 0; j < srcRect.Width; j++)
                    {
                        // The fourth byte of each source pixel is the weight. For example, 128
                        // gives 0.502, so a destination byte of 200 under a source byte of 0
                        // becomes (byte)(200*0.498) = 99.
                        double alpha = ((byte*) (srcPixel + 3))[0]/255.0;
                        for (int k = 0; k < 3; k++)
                        {
                            dstPixel[0] = (byte) ((dstPixel[0]*(1.0 - alpha)) + (srcPixel[0]*alpha));
                            dstPixel++;
                            srcPixel++;
                        }
                        // Skips the fourth byte on both sides, leaving the destination's own
                        // fourth byte unchanged.
                        srcPixel++;
                        dstPixel += 1;
                    }
                }
            }
            else
            {
                throw new NotSupportedException("Pixel format not supported!");
            }
            return dstBitmap;
        }

        /// <summary>
        /// Fits the source aspect ratio inside the destination size. Equal sizes are returned at
        /// once.
        /// </summary>
        public static Size GetRefittedSize(Size aDestSize, Size aSourceSize)
        {
            if (aDestSize.Equals(aSourceSize))
            {
                return aDestSize;
            }

            Size returnSize = new Size(0, 0);

            // scaleX is the destination width/height ratio and scaleY the source ratio, despite
            // the names.
            double scaleX = (double) aDestSize.Width/aDestSize.Height;
            double scaleY = (double) aSourceSize.Width/aSourceSize.Height;

            // A wider destination keeps its height: 1920x1080 holding 1024x768 gives 1440x1080.
            // Otherwise the width is kept: 800x800 holding 1600x900 gives 800x450.
            if (scaleX > scaleY)
            {
                returnSize.Height = aDestSize.Height;
                returnSize.Width = (int) (aDestSize.Height*scaleY);
            }
            else
            {
                returnSize.Width = aDestSize.Width;
                returnSize.Height = (int) (aDestSize.Width*(1/scaleY));
            }

            return returnSize;
        }

        /// <summary>
        /// Compares the same rectangle in two buffers that share one stride, one row at a time with
        /// memcmp. Returns true at the first row that differs. The rectangle is trimmed at the
        /// right and bottom image edges.
        /// </summary>
        public static unsafe bool HasChangedNative(byte* scan1, byte* scan2, int stride, Size imageSize, Rectangle rect,
            int bytesPerPixel)
        {
            if (rect.Y + rect.Height > imageSize.Height)
                rect.Height = imageSize.Height - rect.Y;

            if (rect.X + rect.Width > imageSize.Width)
                rect.Width = imageSize.Width - rect.X;

            int numBytes = rect.Width*bytesPerPixel;
            int y = rect.Height;
            int y2 = rect.Y;
            int offsetX = rect.X*bytesPerPixel;

            // o and n are byte offsets of row starts, so the loop runs from row rect.Y up to, but
            // not including, row rect.Y + rect.Height.
            for (int n = stride*(y2 + y), o = y2*stride; o < n; o += stride)
            {
                byte* array1 = scan1 + o + offsetX;
                byte* array2 = scan2 + o + offsetX;

                if (Common.memcmp(array1, array2, numBytes) != 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Same row walk as HasChangedNative, but compares pixel by pixel as 32-bit ints, so it
        /// fits 4-byte pixel buffers.
        /// </summary>
        public static unsafe bool HasChanged(byte* scan1, byte* scan2, int stride, Size imageSize, Rectangle rect,
            int bytesPerPixel)
        {
            if (rect.Y + rect.Height > imageSize.Height)
                rect.Height = imageSize.Height - rect.Y;

            if (rect.X + rect.Width > imageSize.Width)
                rect.Width = imageSize.Width - rect.X;

            int width = rect.Width;
            int y = rect.Height;
            int y2 = rect.Y;
            int offsetX = rect.X;

            int* p1 = (int*) scan1;
            int* p2 = (int*) scan2;

            // Stride in ints, so the row and column offsets below count pixels rather than bytes.
            int stride2 = stride/4;

            int* p1Start, p2Start;

            for (int n = stride2*(y2 + y), o = y2*stride2; o < n; o += stride2)
            {
                p1Start = p1 + o + offsetX;
                p2Start = p2 + o + offsetX;
                for (int i = 0; i < width; i++)
                {
                    if (*p1Start++ != *p2Start++)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Locks only the clipped rectangle of each bitmap and compares 32-bit pixels. Bitmaps of
        /// different sizes throw InvalidDataException.
        /// </summary>
        public static unsafe bool HasChangedSlow(Bitmap bmp1, Bitmap bmp2, Rectangle rect)
        {
            int x, y;

            if (bmp1.Size != bmp2.Size)
            {
                throw new InvalidDataException("Bitmaps aren't equal in size");
            }

            if (rect.Y + rect.Height > bmp1.Height)
                rect.Height = bmp1.Height - rect.Y;

            if (rect.X + rect.Width > bmp1.Width)
                rect.Width = bmp1.Width - rect.X;

            // Locking just the rectangle makes each Scan0 point at the rectangle's top-left
            // corner, so the indices below start at zero.
            BitmapData bmp1Data = bmp1.LockBits(rect, ImageLockMode.ReadOnly, bmp1.PixelFormat);
            BitmapData bmp2Data = bmp2.LockBits(rect, ImageLockMode.ReadOnly, bmp2.PixelFormat);


            int* pLine1 = (int*) bmp1Data.Scan0.ToPointer();
            int* pLine2 = (int*) bmp2Data.Scan0.ToPointer();

            int stride1 = bmp1Data.Stride/4;
            int stride2 = bmp2Data.Stride/4;

            // The finally block unlocks both bitmaps on the early return too.
            try
            {
                for (y = 0; y < rect.Height; y++)
                {
                    int l1 = y*stride1;
                    int l2 = y*stride2;
                    for (x = 0; x < rect.Width; x++)
                    {
                        if (pLine1[l1 + x] != pLine2[l2 + x])
                        {
                            return true;
                        }
                    }
                }
            }
            finally
            {
                bmp1.UnlockBits(bmp1Data);
                bmp2.UnlockBits(bmp2Data);
            }

            return false;
        }

        /// <summary>
        /// Halves a 32-bit bitmap by taking every second pixel of every second row. The destination
        /// size drives the loops, so the source must be at least twice as wide and tall.
        /// </summary>
        public static unsafe void ShrinkBitmapBy2Slow(Bitmap source, Bitmap destination)
        {
            // Get pointers to the bitmap data
            BitmapData srcData = source.LockBits(new Rectangle(0, 0, source.Width, source.Height),
                ImageLockMode.ReadOnly, source.PixelFormat);
            BitmapData dstData = destination.LockBits(new Rectangle(0, 0, destination.Width, destination.Height),
                ImageLockMode.WriteOnly, destination.PixelFormat);


            int w = destination.Width;
            int h = destination.Height;

            int* srcBPtr = (int*) (void*) srcData.Scan0;
            int* dstBPtr = (int*) (void*) dstData.Scan0;

            int srcStride = srcData.Stride/4;
            int dstStride = dstData.Stride/4;

            int maxH = h*dstStride;

            // Advances two source rows for each destination row.
            int srcIncrement = (srcStride)*2;
            for (int dstRow = 0, srcRow = 0; dstRow < maxH; dstRow += dstStride, srcRow += srcIncrement)
            {
                int x = 0;
                int src = 0;
                while (x < w)
                {
                    dstBPtr[dstRow + x] = srcBPtr[srcRow + src];
                    x++;
                    src += 2;
                }
            }
            destination.UnlockBits(dstData);
            source.UnlockBits(srcData);
        }

        /// <summary>
        /// Same lock, wrap, delegate and unlock pattern as CopyAndResizeBitmap.
        /// </summary>
        public static void ResizeBitmapQuick(Bitmap source, RawBitmap destination)
        {
            BitmapData srcData = source.LockBits(new Rectangle(0, 0, source.Width, source.Height), ImageLockMode.ReadOnly,
                source.PixelFormat);
            RawBitmap srcRawBitmap = new RawBitmap(srcData.Width, srcData.Height, srcData.Stride, srcData.PixelFormat,
                srcData.Scan0);

            ResizeBitmapQuick(srcRawBitmap, destination);

            source.UnlockBits(srcData);
        }

        /// <summary>
        /// Nearest-neighbour resize of 32-bit pixels to the destination's full size. Source column
        /// and row indices are computed once into tables and then reused for every row.
        /// </summary>
        public static unsafe void ResizeBitmapQuick(RawBitmap source, RawBitmap destination)
        {
            int dstWidth = destination.Width;
            int dstHeight = destination.Height;

            double scaleX = (double) source.Width/dstWidth;
            double scaleY = (double) source.Height/dstHeight;


            int* pSrc = (int*) (void*) source.Scan0;
            int* pDst = (int*) (void*) destination.Scan0;

            int[] mulTable = new int[dstWidth];

            for (int i = 0; i < dstWidth; i++)
            {
                // For example, 1920 source columns to 960 gives scale 2 and indices 0, 2, 4. For
                // 100 to 300, the scale is 0.333 and the indices are 0, 0, 0, 1, 1, 1.
                mulTable[i] = (int) (i*scaleX);
            }

            int[] mulTable2 = new int[dstHeight];
            for (int i = 0; i < dstHeight; i++)
            {
                mulTable2[i] = (int) (i*scaleY);
            }

            int srcStride = source.Stride/4;
            int dstStride = destination.Stride/4;

            int* pDstTemp, pSrcTemp;

            int maxH = dstStride*dstHeight;

            int sY = 0;
            int ss = 0;
            // ss walks destination row starts in ints, and sY counts destination rows to pick the
            // source row from the table.
            while (ss < maxH)
            {
                pDstTemp = &pDst[ss];
                pSrcTemp = &pSrc[mulTable2[sY]*srcStride];
                for (int x = 0; x < dstWidth; x++)
                {
                    *pDstTemp++ = pSrcTemp[mulTable[x]];
                }
                ss += dstStride;
                sY++;
            }
        }

        public static void ResizeBitmapBilinear(Bitmap source, RawBitmap destination)
        {
            BitmapData srcData = source.LockBits(new Rectangle(0, 0, source.Width, source.Height), ImageLockMode.ReadOnly,
                source.PixelFormat);
            RawBitmap srcRawBitmap = new RawBitmap(srcData.Width, srcData.Height, srcData.Stride, srcData.PixelFormat,
                srcData.Scan0);

            ResizeBitmapBilinear(srcRawBitmap, destination);

            source.UnlockBits(srcData);
        }

        /// <summary>
        /// Resizes 32-bit pixels by blending each point's 2x2 source neighbourhood per byte,
        /// including the fourth byte.
        /// </summary>
        public static unsafe void ResizeBitmapBilinear(RawBitmap source, RawBitmap destination)
        {
            int dstWidth = destination.Width;
            int dstHeight = destination.Height;
            int srcWidth = source.Width;
            int srcHeight = source.Height;

            double scaleX = (double) srcWidth/dstWidth;
            double scaleY = (double) srcHeight/dstHeight;

            int* pSrc = (int*) (void*) source.Scan0;
            int* pDst = (int*) (void*) destination.Scan0;

            int[] tableX = new int[dstWidth];
            for (int i = 0; i < dstWidth; i++)
            {
                tableX[i] = (int) (i*scaleX);
            }

            int srcStride = source.Stride/4;
            int dstStride = destination.Stride/4;

            for (int y = 0; y < dstHeight; y++)
            {
                int dstYAdj = y*dstStride;
                int origY = (int) (y*scaleY);
                int srcYAdj = origY*srcStride;

                double sy = y*scaleY; // y position from source image

                for (int x = 0; x < dstWidth; x++)
                {
                    double sx = x*scaleX; // x position from source image

                    // When sy is a whole number, dy is 1, so the whole weight falls on the current
                    // row c1/c2 and not on c3/c4.
                    double dy = 1 - (sy - Math.Floor(sy)); // height at the bottom of the pixel
                    double dx = 1 - (sx - Math.Floor(sx)); // width at the right of the pixel

                    int col = 0; // actual color to select

                    // dx is the weight of the left pixel c1. For example, sx 2.25 gives dx 0.75,
                    // so channel values 100 and 200 blend to 100*0.75 + 200*0.25 = 125.
                    int srcXAdj = tableX[x];

                    // get the colors of the current row
                    byte* c1 = (byte*) &pSrc[srcYAdj + srcXAdj];
                    byte* c2 = (byte*) &pSrc[srcYAdj + srcXAdj + 1];

                    //blend the colors
                    if (origY < srcHeight - 1)
                    {
                        // The row below is read only when one exists, so the last source row never
                        // reads past the bottom.
                        byte* c3 = (byte*) &pSrc[srcYAdj + srcStride + srcXAdj];
                        byte* c4 = (byte*) &pSrc[srcYAdj + srcStride + srcXAdj + 1];

                        for (int i = 0; i < 4; i++)
                        {
                            ((byte*) &col)[i] =
                                (byte)
                                    ((((c1[i])*dx) + ((c2[i])*(1 - dx)))*dy + (((c3[i])*dx) + ((c4[i])*(1 - dx)))*
                                     (1 - dy));
                        }
                    }
                    else
                    {
                        // On the last source row, only the horizontal blend is used.
                        for (int i = 0; i < 4; i++)
                        {
                            ((byte*) &col)[i] = (byte) (((c1[i])*dx) + ((c2[i])*(1 - dx)));
                        }
                    }
                    pDst[dstYAdj + x] = col;
                }
            }
        }

        /// <summary>
        /// Halves a 4-byte-per-pixel image by averaging each 2x2 block byte by byte. srcTemp2 is
        /// the right neighbour, and srcTemp3 and srcTemp4 are the pixels below.
        /// </summary>
        public static unsafe void ShrinkBitmapBy2Smooth(void* sourceData, int sourceStride, Size sourceSize,
            void* destData, int destStride, Size destSize, PixelFormat format)
        {
            int w = destSize.Width;
            int h = destSize.Height;

            byte* dataS = (byte*) sourceData;
            byte* dataD = (byte*) destData;

            int maxH = h*destStride;

            int srcIncrement = (sourceStride)*2;

            for (int i = 0, j = 0; i < maxH; i += destStride, j += srcIncrement)
            {
                byte* srcTemp = dataS + j;
                byte* srcTemp2 = dataS + j + 4;
                byte* srcTemp3 = dataS + j + sourceStride;
                byte* srcTemp4 = dataS + j + 4 + sourceStride;
                byte* dstTemp = dataD + i;

                // Each sample is shifted right by 2 before adding, so the sum is at most 4*63 =
                // 252 and fits a byte. For example, 200, 200, 100 and 100 give 50+50+25+25 = 150.
                for (int ii = 0; ii < w; ii++)
                {
                    *(dstTemp++) = (byte) ((*(srcTemp++) >> 2) + (*(srcTemp2++) >> 2) + (*(srcTemp3++) >> 2) + (*(srcTemp4++) >> 2));
                    *(dstTemp++) = (byte) ((*(srcTemp++) >> 2) + (*(srcTemp2++) >> 2) + (*(srcTemp3++) >> 2) + (*(srcTemp4++) >> 2));
                    *(dstTemp++) = (byte) ((*(srcTemp++) >> 2) + (*(srcTemp2++) >> 2) + (*(srcTemp3++) >> 2) + (*(srcTemp4++) >> 2));
                    *(dstTemp++) = (byte) ((*(srcTemp++) >> 2) + (*(srcTemp2++) >> 2) + (*(srcTemp3++) >> 2) + (*(srcTemp4++) >> 2));

                    // The four byte increments moved each pointer through one pixel. Adding 4 more
                    // skips the pixel that the neighbour pointer already covered.
                    srcTemp += 4;
                    srcTemp2 += 4;
                    srcTemp3 += 4;
                    srcTemp4 += 4;
                }
            }
        }

        /// <summary>
        /// Halves 32-bit pixels by copying every second pixel of every second row.
        /// </summary>
        public static unsafe void ShrinkBitmapBy2Quick(void* sourceData, int sourceStride, Size sourceSize,
            void* destData, int destStride, Size destSize, PixelFormat format)
        {
            int w = destSize.Width;
            int h = destSize.Height;

            byte* dataS = (byte*) sourceData;
            byte* dataD = (byte*) destData;

            int* srcT;
            int* dstT;

            int maxH = h*destStride;

            int srcIncrement = (sourceStride)*2;

            for (int i = 0, j = 0; i < maxH; i += destStride, j += srcIncrement)
            {
                srcT = (int*) (dataS + j);
                dstT = (int*) (dataD + i);
                int ii = 0;
                while (ii < w)
                {
                    *(dstT++) = *(srcT++);
                    ii++;
                    // The second increment skips the odd source pixel.
                    srcT++;
                }
            }
        }

        /// <summary>
        /// Quarters 32-bit pixels by copying every fourth pixel of every fourth row.
        /// </summary>
        public static unsafe void ShrinkBitmapBy4Quick(void* sourceData, int sourceStride, Size sourceSize,
            void* destData, int destStride, Size destSize, PixelFormat format)
        {
            int w = destSize.Width;
            int h = destSize.Height;

            byte* dataS = (byte*) sourceData;
            byte* dataD = (byte*) destData;

            int* srcT;
            int* dstT;

            int maxH = h*destStride;

            int srcIncrement = (sourceStride)*4;

            for (int i = 0, j = 0; i < maxH; i += destStride, j += srcIncrement)
            {
                srcT = (int*) (dataS + j);
                dstT = (int*) (dataD + i);
                int ii = 0;
                while (ii < w)
                {
                    *(dstT++) = *(srcT++);
                    ii++;
                    // Together with the post-increment, this moves the source four pixels per
                    // destination pixel.
                    srcT += 3;
                }
            }
        }
    }
}
