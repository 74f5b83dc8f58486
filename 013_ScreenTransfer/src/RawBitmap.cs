/*
 * Describes a pixel buffer by width, height, stride, format and a Scan0 pointer. The buffer is
 * either owned unmanaged memory or a pointer owned elsewhere. Owned memory is freed by Dispose or
 * the finalizer.
 */
using System;
using System.Runtime.CompilerServices;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
namespace ScreenTransfer
{
	public class RawBitmap
	{
		private Size size;
		private IntPtr scan0;
		private int stride;
		private int width;
		private int height;
		private PixelFormat format;
		/// <summary>
		/// Set only when this object allocated scan0, so wrapped external memory is never freed
		/// here.
		/// </summary>
		private bool allocated;

		public RawBitmap(int w, int h, PixelFormat f)
		{
			width = w;
			height = h;
			size = new Size(width, height);
			// Rows are packed without padding. Formats unknown to GetBytesPerPixel give stride 0
			// and a zero-size allocation.
			stride = width*BitmapTools.GetBytesPerPixel(f);
			format = f;
			scan0 = Marshal.AllocHGlobal(stride*height);
			allocated = true;
		}

		/// <summary>
		/// Wraps an existing pointer. The caller keeps that memory alive, for example locked, while
		/// this object is used.
		/// </summary>
		public RawBitmap(int w, int h, int s, PixelFormat f, IntPtr s0)
		{
			width = w;
			height = h;
			size = new Size(width, height);
			stride = s;
			format = f;
			scan0 = s0;
			allocated = false;
		}

		public RawBitmap(Bitmap bmp)
		{
			CopyBitmap(bmp);
		}

		/// <summary>
		/// Keeps the GDI+ stride, so padding bytes are copied too.
		/// </summary>
		private unsafe void CopyBitmap(Bitmap bmp)
		{
			BitmapData bmpData = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, bmp.PixelFormat);
			width = bmpData.Width;
			height = bmpData.Height;
			size = new Size(width, height);
			stride = bmpData.Stride;
			format = bmpData.PixelFormat;
			scan0 = Marshal.AllocHGlobal(stride*height);
			Common.MemCpy(scan0.ToPointer(), bmpData.Scan0.ToPointer(), stride*height);
			bmp.UnlockBits(bmpData);
			allocated = true;
		}

		~RawBitmap()
		{
			Dispose();
		}

		/// <summary>
		/// Setting scan0 to zero afterwards makes later calls, including the finalizer's, free
		/// nothing.
		/// </summary>
		public void Dispose()
		{
			if (allocated && scan0 != IntPtr.Zero)
			{
				Marshal.FreeHGlobal(scan0);
			}
			scan0 = IntPtr.Zero;
		}

		/// <summary>
		/// Copies the pixels row by row into a new bitmap, so this stride may differ from the
		/// stride GDI+ picks for the new bitmap.
		/// </summary>
		public unsafe Bitmap ToBitmap()
		{
			Bitmap bmp = new Bitmap(width, height, format);
			BitmapData bmpData = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.WriteOnly, bmp.PixelFormat);
			byte* dst = (byte*)bmpData.Scan0.ToPointer();
			byte* src = (byte*)scan0.ToPointer();
			// Copies only the bytes that both rows hold.
			int rowBytes = Math.Min(stride, bmpData.Stride);
			for (int y = 0; y < height; y++)
			{
				Common.MemCpy(dst + y*bmpData.Stride, src + y*stride, rowBytes);
			}
			bmp.UnlockBits(bmpData);
			return bmp;
		}

		public PixelFormat PixelFormat => format;

        public IntPtr Scan0 => scan0;

        public int Stride => stride;

        public int Width => width;

        public int Height => height;

        public Size Size => size;
    }
}
