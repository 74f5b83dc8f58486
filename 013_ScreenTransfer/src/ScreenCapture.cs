using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Text;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.IO.Compression;
using Logger;



namespace ScreenTransfer
{
    /// <summary>
    /// Owns the capture bitmaps, the double-buffered frame copies and a pinned staging array.
    /// Callers must call Dispose, because the pinned handle is freed only there, by the finalizer
    /// or by a reallocation.
    /// </summary>
    class ScreenCapture : IDisposable
    {
        #region Parameters

        #region Capturing Variables
        /// <summary>
        /// The buffer where the graphics are capture to.
        /// </summary>
        private RawBitmap captureBuffer;
        /// <summary>
        /// The temporary bitmaps used to capture the screen,
        /// they share the memory directly with the graphics objects.
        /// </summary>
        private Bitmap captureTmpBuffer1, captureTmpBuffer2;
        /// <summary>
        /// The graphics handles, which are attached to the temporary bitmaps.
        /// </summary>
        private Graphics captureGraphics1, captureGraphics2;
        /// <summary>
        /// An array of graphics handles, which is used to support double buffering.
        /// </summary>
        private Graphics[] captures;
        /// <summary>
        /// An array of bitmaps to work as temporary screen buffers in double buffering.
        /// </summary>
        private Bitmap[] captureTmpBuffers;
        #endregion

        #region Comparison Variables

        /// <summary>
        /// The buffer with the current frame.
        /// </summary>
        private RawBitmap buffer1;
        /// <summary>
        /// The buffer with the previous frame.
        /// </summary>
        private RawBitmap buffer2;
        /// <summary>
        /// The double buffers to alternate between in frames.
        /// </summary>
        private RawBitmap[] buffers;
        /// <summary>
        /// The index of the double buffer currently in use.
        /// </summary>
        private int currentBuffer;
        
        #endregion

        /// <summary>
        /// The horizontal and vertical size of the blocks the screen gets divded into.
        /// </summary>
        private int blockSize;

        /// <summary>
        /// The timestamps keeping track when a block has been changed.
        /// </summary>
        private long[] changedBlocks;
        /// <summary>
        /// One flag per block, cleared before each rectangle-driven pass, so a block touched by
        /// several change rectangles is compared only once per frame.
        /// </summary>
        private bool[] checkedBlocks;
        /// <summary>
        /// The number of blocks in the changedBlocks array.
        /// </summary>
        private int blockCountVert;
        /// <summary>
        /// Block counts round up, so edge blocks can reach past the frame. A 1000 px width with 64
        /// px blocks gives 16 columns covering 1024 px.
        /// </summary>
        private int blockCountHoriz;
        /// <summary>
        /// The timestamp of the previous change.
        /// </summary>
        private long prevChange;
        /// <summary>
        /// The timestamp of the current change.
        /// </summary>
        private long currentChange;
        /// <summary>
        /// A clock to keep track of the passage of time.
        /// </summary>
        private Stopwatch clock;

        /// <summary>
        /// Screen capturing method.
        /// </summary>
        CaptureMode mCapMode;

        /// <summary>
        /// Whether a full update should be done or not.
        /// </summary>
        bool mFullUpdate;

        /// <summary>
        /// Whether the memory for the bitmaps was allocated or not.
        /// </summary>
        bool combinedDataAllocated;
        /// <summary>
        /// A handle to the memory region.
        /// </summary>
        GCHandle combinedDataHandle;
        /// <summary>
        /// The pinned byte array backing the combined bitmaps.
        /// </summary>
        byte[] combinedData;
        /// <summary>
        /// The size of the memory region.
        /// </summary>
        int combinedDataSize;
        /// <summary>
        /// A temporary bitmap withing the memory region.
        /// </summary>
        Bitmap combinedBitmap;

        /// <summary>
        /// Timestamps of the first large change.
        /// </summary>
        DateTime mSequentalLargeUpdateStartTime;
        /// <summary>
        /// Video mode logic.
        /// </summary>
        int mVideoModeExtraDelay;
        /// <summary>
        /// Set and cleared only by AutodetectVideoMode. It picks the video quality, halves the
        /// low-quality image, and defers non-forced full updates.
        /// </summary>
        bool mVideoMode;
        /// <summary>
        /// Saturating counter kept in 0..3. It goes up on each large-change frame and down on each
        /// other frame.
        /// </summary>
        int mChangesForVideo;
        ImageCodecInfo mCodec;

        /// <summary>
        /// Records a full update that was asked for during video mode, so it can be applied on the
        /// first capture after video mode ends.
        /// </summary>
        bool mFullUpdateAfterVideo;
        #endregion

        /// <summary>
        /// Creates a new ScreenCapture object.
        /// </summary>
        /// <param name="blockSize">The size of the blocks the screen got divded into.</param>
        public ScreenCapture(int blockSize)
        {
            this.blockSize = blockSize;

            mChangesForVideo = 0;
            mVideoMode = false;
            mVideoModeExtraDelay = 0;

            buffer1 = null;
            buffer2 = null;
            buffers = null;
            captureGraphics1 = null;
            captureGraphics2 = null;
            captureTmpBuffer1 = null;
            captureTmpBuffer2 = null;

            currentBuffer = 0;

            changedBlocks = null;
            checkedBlocks = null;
            blockCountHoriz = 0;
            blockCountVert= 0;

            combinedDataAllocated = false;
            combinedBitmap = null;
            // Allocates and pins an empty array, so combinedDataHandle is valid before the block
            // grid is known.
            AllocateCombinedMemory(0);

            mFullUpdate = false;
            mFullUpdateAfterVideo = false;
            prevChange = 0;
            currentChange = 0;

            mCapMode = Common.CaptureMode;

            clock = new Stopwatch();
            clock.Start();

            InitCapture();
        }

        // Public implementation of Dispose pattern callable by consumers. 
        public void Dispose()
        {
            FreeCombinedData();
            FreeCaptureBuffers();

            if (captureBuffer != null)
            {
                captureBuffer.Dispose();
            }
            captureBuffer = null;
            GC.SuppressFinalize(this);
        }

        ~ScreenCapture()
        {
            // The finalizer runs the same path as Dispose, so a pinned array is still released if
            // the object is only collected.
            Dispose();
        }

        /// <summary>
        /// Initializes the capture system.
        /// </summary>
        private void InitCapture()
        {
            // MaxValue marks "no large-change run started". AutodetectVideoMode replaces it with
            // the current time on its first call.
            mSequentalLargeUpdateStartTime = DateTime.MaxValue;

            if (mCapMode == CaptureMode.MirrorDriver)
            {
                // With this mode, construction and every reset end in this exception. The
                // rectangle-driven branches are therefore reached only if the mode changes
                // afterwards.
                throw new NotSupportedException("MirrorDriver is not supported in this build!");
            }

            mCodec = getEncoderInfo("image/jpeg");
        }

        /// <summary>
        /// Resets the capturing subsystem.
        /// </summary>
        public void ResetCapture()
        {
            FreeCaptureBuffers();

            // Buffers stay null after a reset. The next CaptureScreenChanges sees
            // captureTmpBuffer1 == null and rebuilds everything at the current sizes.
            InitCapture();
        }

        /// <summary>
        /// Frees the capture graphics and buffers.
        /// </summary>
        private void FreeCaptureBuffers()
        {
            if (captureGraphics1 != null)
            {
                captureGraphics1.Dispose();
            }

            if (captureGraphics2 != null)
            {
                captureGraphics2.Dispose();
            }

            if (captureTmpBuffer1 != null)
            {
                captureTmpBuffer1.Dispose();
            }

            if (captureTmpBuffer2 != null)
            {
                captureTmpBuffer2.Dispose();
            }
            
            if (buffer1 != null)
            {
                buffer1.Dispose();
            }

            if (buffer2 != null)
            {
                buffer2.Dispose();
            }

            captureGraphics1 = null;
            captureGraphics2 = null;
            captureTmpBuffer2 = null;
            captureTmpBuffer1 = null;
            buffer1 = null;
            buffer2 = null;
        }

        /// <summary>
        /// Inits and Allocates Graphics with settings
        /// </summary>
        /// <param name="buffer"></param>
        /// <param name="graphics"></param>
        /// <returns></returns>
        private bool InitGraphics(Bitmap buffer, ref Graphics graphics)
        {
            if (buffer == null)
            {
                return false;
            }

            if (graphics != null)
            {
                graphics.Dispose();
                graphics = null;
            }

            graphics = Graphics.FromImage(buffer);

            // No smoothing, offset or interpolation, so drawing writes exact pixels and unchanged
            // regions compare as equal bytes.
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.PixelOffsetMode = PixelOffsetMode.None;
            graphics.InterpolationMode = InterpolationMode.NearestNeighbor;

            return true;
        }

        /// <summary>
        /// Initializes a Buffer
        /// </summary>
        /// <param name="buffer"></param>
        /// <param name="screenSize"></param>
        /// <returns></returns>
        private bool InitBuffer(ref RawBitmap buffer, Size screenSize)
        {
            // Returns false when the existing buffer already fits, so callers can tell reuse from
            // reallocation.
            if (buffer != null && buffer.Size == screenSize)
            {
                return false;
            }

            if (buffer != null)
            {
                buffer.Dispose();
                buffer = null;
            }

            try
            {
                buffer = new RawBitmap(
                    screenSize.Width,
                    screenSize.Height,
                    System.Drawing.Imaging.PixelFormat.Format32bppRgb);
        }
            catch (System.Exception ex)
            {
                Logging.LogError("ScreenTransfer_General", "Bitmap create failed. w=" + screenSize.Width + " h=" + screenSize.Height + " pix=" + PixelFormat.Format32bppRgb.ToString());
                // Rethrows after logging, so a failed allocation leaves the ref argument null and
                // aborts the caller.
                throw;
            }

            return true;
        }

        /// <summary>
        /// Initializes a Buffer (not for the capture buffer)
        /// </summary>
        /// <param name="buffer"></param>
        /// <param name="screenSize"></param>
        /// <returns></returns>
        private bool InitBuffer(ref Bitmap buffer, Size screenSize)
        {
            if (buffer != null && buffer.Size == screenSize)
            {
                return false;
            }

            if (buffer != null)
            {
                buffer.Dispose();
                buffer = null;
            }

            try
            {
                buffer = new Bitmap(
                        screenSize.Width,
                        screenSize.Height,
                        PixelFormat.Format32bppRgb);
        }
            catch (System.Exception ex)
            {
                Logging.LogError("ScreenTransfer_General", "Bitmap create failed. w=" + screenSize.Width + " h=" + screenSize.Height + " pix=" + PixelFormat.Format32bppRgb.ToString());
                throw;
            }

            return true;
        }

        /// <summary>
        /// Initializes the blocks array based on the given screen size.
        /// </summary>
        /// <param name="screenSize">The size of the screen used to calculate the number of blocks.</param>
        private bool InitChangedBlocks(Size screenSize)
        {
            // Uses the resized size, so blocks index the compared frames and not the raw capture
            // area.
            int setBlockCountHoriz = (int)Math.Ceiling((double)screenSize.Width / (double)blockSize);
            int setBlockCountVert = (int)Math.Ceiling((double)screenSize.Height / (double)blockSize);

            if (blockCountHoriz != setBlockCountHoriz || blockCountVert != setBlockCountVert)
            {
                blockCountHoriz = setBlockCountHoriz;
                blockCountVert = setBlockCountVert;
                changedBlocks = new long[blockCountHoriz * blockCountVert];
                checkedBlocks = new bool[blockCountHoriz * blockCountVert];

                // A grid change makes every old timestamp meaningless, so the next frame marks
                // every block.
                DoFullUpdate(true);
                // Sized for every block at 4 bytes per pixel. Example: 20x12 blocks of 64 px take
                // 20*12*64*64*4 = 3,932,160 bytes.
                AllocateCombinedMemory(blockCountHoriz * blockCountVert * blockSize * blockSize * 4);

                return true;
            }

            return false;
        }
        
        /// <summary>
        /// Reallocate combined memory
        /// </summary>
        /// <param name="size"></param>
        private void AllocateCombinedMemory(int size)
        {
            // Frees the old pin first. Reallocating without this would leak a pinned handle.
            FreeCombinedData();

            combinedDataSize = size;
            combinedData = new byte[combinedDataSize];
            combinedDataHandle = GCHandle.Alloc(combinedData, GCHandleType.Pinned);
            combinedDataAllocated = true;
        }

        /// <summary>
        /// Free combined memory
        /// </summary>
        private void FreeCombinedData()
        {
            if (combinedBitmap != null)
            {
                combinedBitmap.Dispose();
            }
            combinedBitmap = null;

            if (combinedDataAllocated)
            {
                // Freeing a GCHandle twice throws, so the flag guards against a second call from
                // Dispose or the finalizer.
                combinedDataHandle.Free();
            }
            combinedDataAllocated = false;
            combinedData = null;
        }
        /// <summary>
        /// Captures the current location of the cursors and 
        /// converts the position into screen coordinates.
        /// </summary>
        /// <param name="aLocation">The location converted to screen coordinates.</param>
        public void CaptureCursor(ref Point aLocation, Rectangle captureArea)
        {
            int x = 0, y = 0;

            GDINative.Capture.CaptureCursor(ref x, ref y);

            // Converts to capture-area coordinates. It can go negative or past the area when the
            // cursor is outside.
            aLocation = new Point(x - captureArea.Left, y - captureArea.Top);
        }

        /// <summary>
        /// Forces a full update on all changedBlocks.
        /// </summary>
        public void DoFullUpdate(bool force)
        {
            // During video mode a non-forced request is only recorded. Forced requests, such as
            // those from a grid change, apply at once.
            if (mVideoMode && !force)
            {
                mFullUpdateAfterVideo = true;
                return;
            }

            mFullUpdate = true;
        }

        /// <summary>
        /// Captures the screen and updates the changedBlocks.
        /// </summary>
        /// <param name="resizeTo">The area the captured screen is scaled to.</param>
        /// <param name="captureArea">The area of the screen to capture.</param>
        public void CaptureScreenChanges(Rectangle resizeTo, Rectangle captureArea)
        {
            //Check if a reinit is required cause of invalid state, happens if previous connection has been closed
            if (captureTmpBuffer1 != null && (!captureTmpBuffer1.Size.Equals(captureArea.Size)) || buffer1 != null && (!buffer1.Size.Equals(resizeTo.Size)))
            {
                // A size change since the last frame requires releasing and rebuilding all buffers
                // before drawing into them.
                ResetCapture();
            }

            bool resizeNeeded = !resizeTo.Size.Equals(captureArea.Size);

            if (captureTmpBuffer1 == null)
            {
                InitBuffer(ref buffer1, resizeTo.Size);
                InitBuffer(ref buffer2, resizeTo.Size);
                buffers = new RawBitmap[] { buffer1, buffer2 };

                if (resizeNeeded)
                {
                    InitBuffer(ref captureBuffer, captureArea.Size);
                    // With scaling, one shared capture buffer receives the raw screen and is then
                    // resized into the alternating frame buffers. Both slots of the arrays
                    // therefore point to the same objects.
                    captureTmpBuffer1 = new Bitmap(captureArea.Width, captureArea.Height, captureBuffer.Stride, this.captureBuffer.PixelFormat, captureBuffer.Scan0);
                    InitGraphics(captureTmpBuffer1, ref captureGraphics1);
                    captures = new Graphics[] { captureGraphics1, captureGraphics1 };
                    captureTmpBuffers = new Bitmap[] { captureTmpBuffer1, captureTmpBuffer1 };
                }
                else
                {
                    // Without scaling, each temporary bitmap wraps its frame buffer's memory, so
                    // CopyFromScreen writes straight into the frame that gets compared.
                    captureTmpBuffer1 = new Bitmap(captureArea.Width, captureArea.Height, buffer1.Stride, this.buffer1.PixelFormat, buffer1.Scan0);
                    captureTmpBuffer2 = new Bitmap(captureArea.Width, captureArea.Height, buffer2.Stride, this.buffer2.PixelFormat, buffer2.Scan0);
                    InitGraphics(captureTmpBuffer1, ref captureGraphics1);
                    InitGraphics(captureTmpBuffer2, ref captureGraphics2);
                    captures = new Graphics[] { captureGraphics1, captureGraphics2 };
                    captureTmpBuffers = new Bitmap[] { captureTmpBuffer1, captureTmpBuffer2 };
                }

                // Must come after the frame buffers exist. A new grid also triggers a full update
                // and reallocates the pinned staging memory.
                InitChangedBlocks(resizeTo.Size);

                mSequentalLargeUpdateStartTime = DateTime.MaxValue;
            }

            //Switch Double Buffer Target
            currentBuffer = (currentBuffer == 0) ? (1) : (0);

            List<Rectangle> changes = null;

            switch (mCapMode)
            {
                case CaptureMode.GDI:
                    try
                    {
                        captures[currentBuffer].CopyFromScreen(captureArea.X, captureArea.Y, 0, 0, captureArea.Size, CopyPixelOperation.SourceCopy);
                    }
                    catch (Exception ex)
                    {
                        // After a failed screen copy the frame is skipped entirely: timestamps and
                        // change blocks are not updated, and the next call rebuilds the buffers.
                        ResetCapture();
                        break;
                    }

                    goto default;

                case CaptureMode.MirrorDriver:
                default:
                    if (resizeNeeded)
                    {
                        if (Common.ResizeInterpolation == InterpolationMode.NearestNeighbor)
                        {
                            BitmapTools.ResizeBitmapQuick(captureBuffer, buffers[currentBuffer]);
                        }
                        else
                        {
                            BitmapTools.ResizeBitmapBilinear(captureBuffer, buffers[currentBuffer]);
                        }
                    }

                    // Change timestamps are milliseconds from this instance's stopwatch. They are
                    // compared only with each other.
                    prevChange = currentChange;
                    currentChange = clock.ElapsedMilliseconds;
                    UpdateChangedBlocks(changes);

                    break;
            }
        }

        /// <summary>
        /// Checks the two screens and updates the changedBlocks table accordingly.
        /// </summary>
        /// <param name="changes">The list of changes in the current screen.</param>
        private unsafe void UpdateChangedBlocks(List<Rectangle> changes)
        {
            // A full update deferred during video mode is applied on the first frame after video
            // mode ends.
            if (mFullUpdateAfterVideo && !mVideoMode)
            {
                mFullUpdateAfterVideo = false;
                mFullUpdate = true;
            }

            if (mFullUpdate)
            {
                mFullUpdate = false;
                for (int i = 0; i < (blockCountHoriz * blockCountVert); ++i)
                {
                    // Stamps every block with the current time and skips comparison for this
                    // frame.
                    changedBlocks[i] = currentChange;
                }

                return;
            }

            switch (mCapMode)
            {
                case CaptureMode.GDI:
                    for (int i = 0; i < blockCountHoriz; ++i)
                    {
                        for (int j = 0; j < blockCountVert; ++j)
                        {
                            // Compares the same block in both frame buffers. Buffer order does not
                            // matter for equality, so the double-buffer index is not needed here.
                            if (BitmapTools.HasChangedNative(
                                (byte*)(void*)this.buffer1.Scan0,
                                (byte*)(void*)this.buffer2.Scan0,
                                this.buffer1.Stride,
                                this.buffer1.Size,
                                new Rectangle(
                                    i * blockSize,
                                    j * blockSize,
                                    blockSize,
                                    blockSize
                                    ),
                                 4
                                ))
                            {
                                // The map is row-major: row j, column i gives j*blockCountHoriz +
                                // i.
                                changedBlocks[j * blockCountHoriz + i] = currentChange;
                            }
                        }
                    }
                    break;

                case CaptureMode.MirrorDriver:
                    if (changes != null)
                    {
                        for (int i = 0; i < checkedBlocks.Length; ++i)
                        {
                            checkedBlocks[i] = false;
                        }
                        foreach (Rectangle change in changes)
                        {
                            //Check blocks in change for change
                            int firstBlockTop = change.Y / this.blockSize;
                            // Integer division includes the block containing the exclusive end
                            // edge, so one extra row or column may be checked.
                            int lastBlockBottom = (change.Y + change.Height) / blockSize;

                            int firstBlockLeft = change.X / blockSize;
                            int lastBlockRight = (change.X + change.Width) / blockSize;

                            int row;
                            int rowOffset;
                            int col;
                            int blockindex;

                            for (row = firstBlockTop; row <= lastBlockBottom; ++row)
                            {
                                rowOffset = row * blockCountHoriz;
                                for (col = firstBlockLeft; col <= lastBlockRight; ++col)
                                {
                                    blockindex = rowOffset + col;
                                    // A rectangle reaching the right or bottom screen edge can
                                    // index one past the grid here.
                                    if (!checkedBlocks[blockindex])
                                    {
                                        if (BitmapTools.HasChangedNative(
                                            (byte*)(void*)this.buffer1.Scan0,
                                            (byte*)(void*)this.buffer2.Scan0,
                                            this.buffer1.Stride,
                                            this.buffer1.Size,
                                            new Rectangle(
                                                col * blockSize,
                                                row * blockSize,
                                                blockSize,
                                                blockSize
                                                ),
                                             4
                                            ))
                                        {
                                            changedBlocks[blockindex] = currentChange;
                                        }
                                        checkedBlocks[blockindex] = true;
                                    }
                                }
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Gets all blocks that have changed between the given timestamps.
        /// </summary>
        /// <param name="fromChange">The timestamp of the start of the change period.</param>
        /// <param name="toChange">The timestamp of the end of the change period.</param>
        /// <param name="copyMap">The array containing the changed blocks.</param>
        /// <param name="changeCount">The number of changed blocks.</param>
        private void GetChangeMap(long fromChange, long toChange, ref int[] copyMap, out int changeCount)
        {
            // Clear the copyMap
            for (int i = 0; i < copyMap.Length; ++i)
            {
                copyMap[i] = 0;
            }

            int ccount = 0;
            for (int j = 0; j < changedBlocks.Length; ++j)
            {
                // Both bounds are inclusive. Reset blocks hold -1, so a range starting at 0
                // excludes them.
                if (changedBlocks[j] >= fromChange && changedBlocks[j] <= toChange)
                {
                    ++ccount;
                    copyMap[j] = 1;
                }
            }

            changeCount = ccount;
        }

        public long CurrentChange
        {
            get { return currentChange; }
        }

        public void AutodetectVideoMode(out bool enabled)
        {
            int[] copymap = new int[this.blockCountHoriz * this.blockCountVert];

            int changedCount;
            this.GetChangeMap(currentChange, currentChange, ref copymap, out changedCount);

            DateTime timeStamp = DateTime.Now;

            // A frame counts as large when changed blocks cover at least 640x480 pixels. With 32
            // px blocks that is 300 blocks.
            bool isLargeUpdate = changedCount * blockSize * blockSize >= 640 * 480;

            if (isLargeUpdate)
            {
                //Large image update

                if (++this.mChangesForVideo > 3)
                {
                    this.mChangesForVideo = 3;
                }

                if (this.mChangesForVideo == 1)
                {
                    mSequentalLargeUpdateStartTime = timeStamp;
                }
            }
            else
            {
                // Restarts the timer when the count is about to drop from 1 to 0, so the time to
                // fall out of video mode is measured from the end of large changes.
                if (this.mChangesForVideo == 1)
                {
                    mSequentalLargeUpdateStartTime = timeStamp;
                }

                if (--this.mChangesForVideo < 0)
                {
                    this.mChangesForVideo = 0;
                }
            }

            if (mSequentalLargeUpdateStartTime.Equals(DateTime.MaxValue))
            {
                mSequentalLargeUpdateStartTime = timeStamp;
            }

            // Elapsed time since the current run of large or small changes began. It is compared
            // against the entry or exit threshold.
            double dt = (timeStamp - mSequentalLargeUpdateStartTime).TotalMilliseconds;

            if (this.mChangesForVideo == 0)
            {
                if (dt > Common.TimeToFallFromVideoMode)
                {
                    this.mVideoMode = false;
                }
            }
            else
            {
                //this.mChangesForVideo != 0
                if (dt > Common.TimeToVideoMode)
                {
                    this.mVideoMode = true;
                }
            }

            if (this.mVideoMode)
            {
                // Adds 500 ms to the high-quality delay, so blocks must settle longer before the
                // reliable image resends them.
                this.mVideoModeExtraDelay = 500;
            }
            else
            {
                this.mVideoModeExtraDelay = 0;
            }

            enabled = this.mVideoMode;
        }

        /// <summary>
        /// Compresses the actualChange into a low quality JPEG image to be transmitted unreliably.
        /// </summary>
        /// <param name="saveTo">An array where to store the results.</param>
        /// <param name="index">The start index where to write into the array.</param>
        /// <param name="length">The maxium length of the array.</param>
        /// <param name="used">An integer that get filled with the number of bytes used in the compressed data.</param>
        /// <param name="fullUpdate">If set to true all changes will be send, not just the actual change.</param>
        public void CompressLowQuality(byte[] saveTo, int index, int length, out int used, out bool fullUpdate)
        {
            int[] copymap = new int[this.blockCountHoriz * this.blockCountVert];

            int changedCount;
            used = 0;
            // Picks only blocks stamped in this frame, so the low-quality image carries just the
            // latest change.
            this.GetChangeMap(currentChange, currentChange, ref copymap, out changedCount);

            if (changedCount == copymap.Length)
            {
                fullUpdate = true;
            }
            else
            {
                fullUpdate = false;
            }

            if (changedCount != 0)
            {
                int quality = this.mVideoMode ? Common.QualityVideo : Common.QualityLow;

                // With HighQualityDelay zero, low-quality images are produced only in video mode.
                // Otherwise the high-quality pass alone delivers changes.
                if (Common.HighQualityDelay != 0 || (Common.HighQualityDelay == 0 && this.mVideoMode))
                {
                    this.CompressScreenBitmaps(
                            saveTo, index, length,
                            out used,
                            copymap, changedCount,
                            quality,
                            true, this.mVideoMode);
                }
            }
        }

        /// <summary>
        /// Compressed the last unacknowledged changes into a high quality JPEG image to be transmitted reliably.
        /// </summary>
        /// <param name="saveTo">An array where to store the results.</param>
        /// <param name="index">The start index where to write into the array.</param>
        /// <param name="length">The maxium length of the array.</param>
        /// <param name="used">An integer that get filled with the number of bytes used in the compressed data.</param>
        /// <param name="fullUpdate">If set to true all changes will be send, not just the acknowledged changes.</param>
        public void CompressHighQuality(byte[] saveTo, int index, int length, out int used, out bool fullUpdate)
        {
            int[] copymap = new int[blockCountHoriz * blockCountVert];

            int changedCount;
            // Blocks unchanged for at least the delay are due. Example: at t=10,000 with a 1,000
            // ms delay plus 500 ms video delay, blocks stamped up to 8,500 qualify.
            long from = currentChange - Common.HighQualityDelay - this.mVideoModeExtraDelay;
            used = 0;
            GetChangeMap(0, from, ref copymap, out changedCount);

            if (changedCount == copymap.Length)
            {
                fullUpdate = true;
            }
            else
            {
                fullUpdate = false;
            }

            if (changedCount != 0)
            {
                int quality = this.mVideoMode ? Common.QualityVideo : Common.QualityHigh;
                this.CompressScreenBitmaps(saveTo, index, length, out used, copymap, changedCount, quality, false, false);
            }
        }


        /// <summary>
        /// Compresses all blocks of the bitmap set in the copyMap array into the target buffer as one picture.
        /// </summary>
        /// <param name="saveTo">The target buffer, presumabely large enough to save the final result.</param>
        /// <param name="index">The index where to copy the data too.</param>
        /// <param name="used">The number of bytes used in target buffer.</param>
        /// <param name="copyMap">The blocks that are included in the target picture.</param>
        /// <param name="changedCount">The number of blocks set in copyMap.</param>
        /// <param name="lowQuality">If the target picture is send using an low quality connection.</param>
        private unsafe void CompressScreenBitmaps(byte[] saveTo, int index, int length, out int used, int[] copyMap, int changedCount, int imageQuality, bool lowQuality, bool videoMode)
        {
            int combinedSize = 0;
            int combinedWidth, combinedHeight;
            int bpp = BitmapTools.GetBytesPerPixel(this.buffers[currentBuffer].PixelFormat);
            // Row stride in bytes of the staging image, where all changed blocks sit side by side.
            // Example: 10 blocks of 64 px at 4 bytes give 2,560.
            combinedSize = changedCount * blockSize * bpp;

            GetScreenBitmaps((byte*)(void*)combinedDataHandle.AddrOfPinnedObject(), combinedSize, this.buffers[currentBuffer], blockSize, copyMap);

            combinedWidth = blockSize;
            // Holds the stride, because the Bitmap constructor below takes width, height, stride
            // in that order. The staging image is blockSize rows tall.
            combinedHeight = combinedSize;

            if (lowQuality && videoMode)
            {
                // Halves both the row count and the stride. The shrink writes in place into the
                // same pinned memory.
                combinedWidth = combinedWidth / 2;
                combinedHeight = combinedHeight / 2;

                BitmapTools.ShrinkBitmapBy2Quick(
                    (void*)combinedDataHandle.AddrOfPinnedObject(),
                    combinedSize,
                    new Size(changedCount * blockSize, blockSize),
                    (void*)combinedDataHandle.AddrOfPinnedObject(),
                    combinedHeight,
                    new Size(changedCount * combinedWidth, combinedWidth),
                    this.buffers[currentBuffer].PixelFormat);
            }

            try
            {
                int subSetCount = 0;
                int outerIndex = 0; //where to stuff data into stream
                int combinedStartPos = 0;   //where to get data from combined bitmap
                int remainedWidth = changedCount * combinedWidth;
                // Each JPEG covers at most 32,768 px in width, which keeps widths and the subset
                // count within the Int16 header fields.
                int subSetWidthMax = (int)Math.Pow(2, 15);

                subSetCount = (int)Math.Ceiling(((double)remainedWidth / (double)subSetWidthMax));

                //reserve the header at the start of the stream
                outerIndex += 10;

                int changeMapLen;

                //Write change map just after the header, calculate and return the length of the fill
                CompressChangeMap(copyMap, this.blockCountHoriz, saveTo, index + outerIndex, length, out changeMapLen);
                outerIndex += changeMapLen;

                //Split image into subsets and write them into a list
                for (int i = 0; i < subSetCount; i++)
                {
                    int subSetWidth = Math.Min(remainedWidth, subSetWidthMax);
                    IntPtr startPosSubset = new IntPtr(
                                    (void*)((long)(void*)combinedDataHandle.AddrOfPinnedObject()
                                    + combinedStartPos
                                    * bpp));

                    if (combinedBitmap != null)
                    {
                        combinedBitmap.Dispose();
                    }
                    combinedBitmap
                        = new Bitmap(subSetWidth
                    , combinedWidth
                    , combinedHeight
                    , this.buffers[currentBuffer].PixelFormat
                    , startPosSubset);

                    // Reserves a 4-byte length before each JPEG. It is back-filled once the
                    // encoded size is known.
                    outerIndex += 4;

                    int innerUsed;
                    CompressBitmap(combinedBitmap, mCodec, imageQuality, saveTo, index + outerIndex, length, out innerUsed);

                    Buffer.BlockCopy(BitConverter.GetBytes(innerUsed), 0, saveTo, index + outerIndex - 4, 4);

                    outerIndex += innerUsed;
                    combinedStartPos += subSetWidth;
                    remainedWidth -= subSetWidth;
                }

                //Add total stream length into first position

                Buffer.BlockCopy(BitConverter.GetBytes(outerIndex), 0, saveTo, index + 0, 4);
                Buffer.BlockCopy(BitConverter.GetBytes((Int16)this.blockSize), 0, saveTo, index + 4, 2);
                Buffer.BlockCopy(BitConverter.GetBytes((Int16)combinedWidth), 0, saveTo, index + 6, 2);
                Buffer.BlockCopy(BitConverter.GetBytes((Int16)subSetCount), 0, saveTo, index + 8, 2);
                used = outerIndex;
            }
            catch (System.Exception ex)
            {
                Logging.LogError("ScreenTransfer_General", "Bitmap compress failed. w=" + (changedCount * combinedWidth) + " h=" + combinedWidth + " stride=" + combinedHeight + " pix="
                                + (this.buffers[currentBuffer] == null
                                    ? "null"
                                    : this.buffers[currentBuffer].PixelFormat.ToString()));
                used = 0;
            }

        }

        /// <summary>
        /// Resets all change timestamps older than current time minus Common.HighQualityDelay minus mVideoModeExtraDelay.
        /// </summary>
        public void ResetChanges()
        {
            // Clears blocks already sent at high quality, using the same cutoff
            // CompressHighQuality used.
            this.ResetChanges(0, currentChange - Common.HighQualityDelay - mVideoModeExtraDelay);
        }

        /// <summary>
        /// Resets all change timestamps that are newer than fromChange and older than toChange.
        /// </summary>
        /// <param name="fromChange">The timestamp of which change to start resetting at.</param>
        /// <param name="toChange">The timstamp of which change to end resetting at.</param>
        public void ResetChanges(long fromChange, long toChange)
        {
            for (int i = 0; i < changedBlocks.Length; ++i)
            {
                if (changedBlocks[i] >= fromChange && changedBlocks[i] <= toChange)
                {
                    // -1 lies outside every non-negative range, so the block is not selected again
                    // until it changes.
                    changedBlocks[i] = -1;
                }
            }
        }

        /// <summary>
        /// Copies all blocks in the screen buffer indicated by the block change map.
        /// </summary>
        /// <param name="ptrTo">A pointer to where the data should be copied.</param>
        /// <param name="strideTo">The stride of the target buffer.</param>
        /// <param name="rawFrom">The screen buffer where to copy from.</param>
        /// <param name="blockSize">The block size of the blocks which have to be copied.</param>
        /// <param name="changeMap">The map indicating which blocks to copy.</param>
        private unsafe void GetScreenBitmaps(byte* ptrTo, int strideTo, RawBitmap rawFrom, int blockSize, int[] changeMap)
        {
            byte* ptrFrom = (byte*)((IntPtr)rawFrom.Scan0).ToPointer();
            int strideFrom = rawFrom.Stride;
            int strideFromHeight = strideFrom * rawFrom.Height;

            int bpp = BitmapTools.GetBytesPerPixel(rawFrom.PixelFormat);

            int imageRowNo = 0;
            // Despite the name, this is bytes per pixel.
            int bitStride = bpp;

            for (int blockRow = 0; blockRow < blockCountVert; ++blockRow)
            {
                int blockCol = 0;
                int blockRowOffset = blockRow * blockCountHoriz;

                while (blockCol < blockCountHoriz && changeMap[blockRowOffset + blockCol] != 1)//search next used block
                {
                    ++blockCol;
                }

                while (blockCol < blockCountHoriz && changeMap[blockRowOffset + blockCol] == 1)
                {
                    //found first used block, collect number of sequencial used blocks
                    int colspan = 0;
                    for (int l = blockCol; l < blockCountHoriz && changeMap[blockRowOffset + l] == 1; ++l)
                    {
                        ++colspan;
                    }

                    //copy sequence of used blocks
                    if (colspan > 0)
                    {
                        int originIndex, originOffset;

                        originIndex = (blockRow) * blockSize * strideFrom;
                        originOffset = (blockCol) * blockSize * bitStride;

                        // Runs are laid out left to right in one strip. The offset counts blocks
                        // already placed times block width in bytes.
                        int targetIndex = (imageRowNo) * blockSize * bitStride;
                        int targetOffset = 0;

                        int byteLength = blockSize * colspan * bitStride;

                        // Clips the last run at the frame's right edge, since edge blocks may
                        // extend past the image.
                        if (originOffset + byteLength > strideFrom)
                        {
                            byteLength = strideFrom - originOffset;
                        }

                        int j = 0;
                        // Copies one row per iteration for up to blockSize rows, stopping at the
                        // frame's bottom so partial last rows are not overrun.
                        while (j < blockSize * strideFrom && (originIndex + j) < strideFromHeight)
                        {
                            Common.MemCpy(&ptrTo[targetOffset + targetIndex], &ptrFrom[originOffset + originIndex + j], byteLength);

                            j += strideFrom;
                            targetOffset += strideTo;
                        }

                        imageRowNo += colspan;
                        blockCol += colspan;
                    }

                    while (blockCol < blockCountHoriz && changeMap[blockRowOffset + blockCol] != 1)
                    {
                        ++blockCol;
                    }
                }
            }
        }

        /// <summary>
        /// Encodes the changeMap into a target buffer.
        /// </summary>
        /// <param name="copyMap">The map of blocks which has been copied, will be encoded into a bit field.</param>
        /// <param name="stride">The number of blocks placed in each row of the image, used to enable packing more than 65535 blocks into 
        /// the target buffer.</param>
        /// <param name="saveTo">The buffer to save the results to.</param>
        /// <param name="index">The start index where to start the wtiting.</param>
        /// <param name="length">The maxium length the buffer may have.</param>
        /// <param name="used">An integer that received the total number of bytes written to the saveTo buffer.</param>
        private unsafe void CompressChangeMap(int[] copyMap, int stride, byte[] saveTo, int index, int length, out int used)
        {
            int splanLength = 0;

            fixed (int* ptrMap = copyMap)
            {
                int* ptrNext = ptrMap;

                // Packs 8 blocks per byte, least significant bit first. The loop starts at Length
                // and runs while i >= 0, so it emits floor(Length/8)+1 bytes. Example: 20 blocks
                // give 3 bytes.
                for (int i = copyMap.Length; i >= 0; i -= 8)
                {
                    int changes = 0;
                    for (int j = 0, left = i < 8 ? i : 8; j < left; ++j, ptrNext++)
                    {
                        changes |= *ptrNext << j;
                    }

                    // Bytes start 4 past index, after the Int16 map length and Int16 row width.
                    saveTo[index + splanLength++ + 4] = (byte)changes;
                }
            }

            used = splanLength + 4;
            Buffer.BlockCopy(BitConverter.GetBytes((Int16)splanLength), 0, saveTo, index, 2);
            Buffer.BlockCopy(BitConverter.GetBytes((Int16)stride), 0, saveTo, index + 2, 2);
        }

        /// <summary>
        /// Compresses a bitmap into a target buffer using a specific JPEG image quality.
        /// </summary>
        /// <param name="bmp">The bitmap to be compressed.</param>
        /// <param name="encoder">The JPEG encoder to be used.</param>
        /// <param name="quality">The JPEG image quality used while compressing.</param>
        /// <param name="saveTo">The buffer to save the results to.</param>
        /// <param name="index">The start index where to start the wtiting.</param>
        /// <param name="length">The maxium length the buffer may have.</param>
        /// <param name="used">An integer that received the total number of bytes written to the saveTo buffer.</param>
        private void CompressBitmap(Bitmap bmp, ImageCodecInfo encoder, long quality, byte[] saveTo, int index, int length, out int used)
        {
            EncoderParameter ePara = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)quality);

            // The stream wraps the caller's array, so JPEG bytes land directly in the output
            // packet.
            MemoryStream ms = new MemoryStream(saveTo, index, length - index);
            EncoderParameters eParams = new EncoderParameters(1);
            eParams.Param[0] = ePara;

            long startPos = ms.Position;
            bmp.Save(ms, encoder, eParams);
            // Bytes actually written, measured from the stream's start position.
            used = (int)(ms.Position - startPos);
        }

        /// <summary>
        /// Helper function to get the right encoder from the encoders list.
        /// </summary>
        /// <param name="mimeType">The MIME-type of the wanted encoder.</param>
        /// <returns>The ImageCodecInfo or null if it wasn't found.</returns>
        private ImageCodecInfo getEncoderInfo(String mimeType)
        {
            ImageCodecInfo[] encoders = ImageCodecInfo.GetImageEncoders();

            for (int j = 0; j < encoders.Length; ++j)
            {
                if (encoders[j].MimeType == mimeType)
                {
                    return encoders[j];
                }
            }
            // A null result leaves mCodec null, which the later Save calls depend on.
            return null;
        }
    }
}
